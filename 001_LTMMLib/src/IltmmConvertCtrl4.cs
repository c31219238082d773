/*
 * Declares a COM dual interface deriving from IltmmConvertCtrl3 that repeats its methods under
 * unchanged DispIds. It adds GetSubObjectDispatch, which returns a sub-object as IDispatch for
 * late-bound callers.
 */
namespace LTMMLib
{
    using System;
    using System.Runtime.InteropServices;

    [ComImport()]
    [Guid("00150B4E-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvertCtrl4 : IltmmConvertCtrl3
    {
        
        #region Methods
        
        [DispId(5)]
        bool HasDialog(
            [In()] int Dialog);
        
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
        
        /// <summary>
        /// This takes the same ObjType argument as GetSubObject, but the result is marshaled as
        /// IDispatch, so members can be called by name or DispId.
        /// </summary>
        [DispId(42)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSubObjectDispatch(
            [In()] int ObjType);
        #endregion
    }
}
