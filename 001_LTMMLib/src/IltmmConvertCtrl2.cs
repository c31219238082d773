/*
 * Declares a COM dual interface that extends IltmmConvertCtrl1 with calls to check for and show
 * dialogs, start and stop conversion, reset source and target, fetch sub-objects and edit the
 * graph. Early-bound calls go through the vtable in declaration order, and late-bound calls use
 * the DispIds.
 */
namespace LTMMLib
{
    using System;
    using System.Runtime.InteropServices;

    [ComImport()]
    [Guid("00150B34-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvertCtrl2 : IltmmConvertCtrl1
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
        
        /// <summary>
        /// The result comes back as a bare IUnknown object, so callers must cast it to the
        /// interface they need.
        /// </summary>
        [DispId(27)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject(
            [In()] int ObjType);
        
        [DispId(28)]
        void EditGraph();
        #endregion
    }
}
