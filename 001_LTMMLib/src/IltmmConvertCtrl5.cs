/*
 * Declares a COM dual interface deriving from IltmmConvertCtrl4 that keeps the earlier methods and
 * DispIds. It adds calls that save settings to, and load them from, a COM stream or a named file,
 * each taking an int Flags value. It also adds a query that reports whether settings can be saved
 * for a given Flags value.
 */
namespace LTMMLib
{
    using System;
    using System.Runtime.InteropServices;

    [ComImport()]
    [Guid("00150B6C-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvertCtrl5 : IltmmConvertCtrl4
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
        
        [DispId(42)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSubObjectDispatch(
            [In()] int ObjType);
        
        /// <summary>
        /// The stream is passed as an untyped IUnknown object, so the object has to support
        /// whatever stream interface the control expects.
        /// </summary>
        [DispId(50)]
        void SaveSettingsToStream(
            [In()] [MarshalAs(UnmanagedType.IUnknown)] object TargetStream, 
            [In()] int Flags);
        
        /// <summary>
        /// The path is marshaled as a BSTR, so a managed string is converted for the call.
        /// </summary>
        [DispId(51)]
        void SaveSettingsToFile(
            [In()] [MarshalAs(UnmanagedType.BStr)] string TargetFile, 
            [In()] int Flags);
        
        /// <summary>
        /// This mirrors SaveSettingsToStream: it takes the same IUnknown stream form plus Flags.
        /// </summary>
        [DispId(52)]
        void LoadSettingsFromStream(
            [In()] [MarshalAs(UnmanagedType.IUnknown)] object sourcestream, 
            [In()] int Flags);
        
        [DispId(53)]
        void LoadSettingsFromFile(
            [In()] [MarshalAs(UnmanagedType.BStr)] string sourcefile, 
            [In()] int Flags);
        
        /// <summary>
        /// This takes the same Flags argument as the save methods and returns a bool, so a caller
        /// can check before saving.
        /// </summary>
        [DispId(54)]
        bool CanSaveObjectSettings(
            [In()] int Flags);
        #endregion
    }
}
