/*
 * Declares the next COM dual interface in the chain, with its own GUID, deriving from
 * IltmmConvertCtrl2 and listing the same methods under the same DispIds.
 */
namespace LTMMLib
{
    using System;
    using System.Runtime.InteropServices;

    /// <summary>
    /// Moving these members would shift their vtable slots for early-bound callers.
    /// </summary>
    [ComImport()]
    [Guid("00150B40-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvertCtrl3 : IltmmConvertCtrl2
    {
        
        #region Methods
        
        [DispId(5)]
        bool HasDialog(
            [In()] int Dialog);
        
        /// <summary>
        /// The window handle is an int rather than an IntPtr, so it travels as a 32-bit value.
        /// </summary>
        [DispId(6)]
        void ShowDialog(
            [In()] int Dialog, 
            [In()] int hWnd);
        
        [DispId(7)]
        void StartConvert();
        
        [DispId(10)]
        void StopConvert();
        
        [DispId(24)]
        void ResetSource();
        
        [DispId(25)]
        void ResetTarget();
        
        [DispId(27)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject(
            [In()] int ObjType);
        
        [DispId(28)]
        void EditGraph();
        #endregion
    }
}
