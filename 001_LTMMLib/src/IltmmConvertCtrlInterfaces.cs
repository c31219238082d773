/*
 * Declares managed views of a COM conversion control as a ladder of versioned interfaces. .NET
 * code drives the control by casting its runtime callable wrapper to whichever level the native
 * object answers to, and the cast queries the object for that level's Guid. IltmmConvertCtrl
 * derives from IltmmConvertCtrl12, which derives from IltmmConvertCtrl11, then IltmmConvertCtrl10
 * and IltmmConvertCtrl9, while IltmmConvertCtrl1 derives from nothing. Each level redeclares every
 * member it offers, in the same order, because a ComImport interface builds its vtable from its
 * own declarations and not from its base interfaces. Every interface is dual, so a member can be
 * called through the vtable or late-bound through IDispatch by its DispId.
 */
namespace LTMMLib
{
    /// <summary>
    /// Its members and DispIds match IltmmConvertCtrl12 one for one, in the same order. A cast to
    /// this type succeeds only when the native object answers QueryInterface for this Guid; a plain
    /// cast that fails throws InvalidCastException and does not fall back to an older level, while
    /// the as operator yields null instead.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("00150BB6-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IltmmConvertCtrl : LTMMLib.IltmmConvertCtrl12
    {

        /// <summary>
        /// This is the first slot after the seven IUnknown and IDispatch slots of a dual interface.
        /// Moving or inserting any member here shifts every later slot, and early-bound calls would
        /// then reach the wrong native method.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool HasDialog([System.Runtime.InteropServices.In()] int Dialog);

        /// <summary>
        /// hWnd is declared as a 32-bit int, so a window handle held as IntPtr must be converted to
        /// int by the caller before the call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void ShowDialog([System.Runtime.InteropServices.In()] int Dialog, [System.Runtime.InteropServices.In()] int hWnd);

        /// <summary>
        /// None of these signatures uses PreserveSig, so the runtime treats each native method as
        /// returning an HRESULT. A failing HRESULT surfaces as a COMException or a mapped .NET
        /// exception, and void here means the native method returns only that HRESULT.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void StartConvert();

        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void StopConvert();

        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void ResetSource();

        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void ResetTarget();

        /// <summary>
        /// MarshalAs IUnknown hands back a runtime callable wrapper over the raw pointer. The
        /// caller must cast it to the interface it expects; that cast queries the native object and
        /// throws InvalidCastException if the object does not support the interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        object GetSubObject([System.Runtime.InteropServices.In()] int ObjType);

        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void EditGraph();

        /// <summary>
        /// Takes the same kind of ObjType argument as GetSubObject but marshals the result as
        /// IDispatch, which suits late-bound use such as dynamic; the two have separate DispIds, 27
        /// and 42.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(42)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([System.Runtime.InteropServices.In()] int ObjType);

        /// <summary>
        /// TargetStream crosses as a bare IUnknown pointer, so the managed signature accepts any
        /// COM-visible object and leaves any check of its type to the native method; Flags goes
        /// through as a raw int.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void SaveSettingsToStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object TargetStream, [System.Runtime.InteropServices.In()] int Flags);

        /// <summary>
        /// The path is passed as a BSTR: the marshaler allocates a copy for the call and frees it
        /// when the call returns, so under COM in-parameter rules the native side may not keep that
        /// pointer.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void SaveSettingsToFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string TargetFile, [System.Runtime.InteropServices.In()] int Flags);

        /// <summary>
        /// The parameter names here are lowercase, unlike TargetStream. COM binds by position and
        /// DispId, not by name, so only C# callers that use named arguments depend on these
        /// spellings.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void LoadSettingsFromStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object sourcestream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(53)]
        void LoadSettingsFromFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sourcefile, [System.Runtime.InteropServices.In()] int Flags);

        /// <summary>
        /// A bool return from a COM interface method marshals by default as VARIANT_BOOL, where -1
        /// means true and 0 means false; the wrapper turns it into a managed bool.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(54)]
        bool CanSaveObjectSettings([System.Runtime.InteropServices.In()] int Flags);

        /// <summary>
        /// Duration and the result are both doubles passed by value with no conversion, and the
        /// managed signature fixes no unit for either.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(58)]
        double EstimateOutputSize([System.Runtime.InteropServices.In()] double Duration);

        [System.Runtime.InteropServices.DispIdAttribute(59)]
        int EstimateOutputBitRate();

        /// <summary>
        /// PauseConvert and RunConvert sit at DispIds 60 and 61, far from StartConvert at 7 and
        /// StopConvert at 10. DispIds only need to be unique within one interface, not contiguous.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void PauseConvert();

        [System.Runtime.InteropServices.DispIdAttribute(61)]
        void RunConvert();

        [System.Runtime.InteropServices.DispIdAttribute(65)]
        void ToggleFullScreenMode();

        /// <summary>
        /// Each coordinate is its own int argument, so no struct layout is involved in marshaling
        /// this call.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(72)]
        void SetVideoWindowPos([System.Runtime.InteropServices.In()] int Left, [System.Runtime.InteropServices.In()] int Top, [System.Runtime.InteropServices.In()] int Width, [System.Runtime.InteropServices.In()] int Height);

        /// <summary>
        /// Only FileName is a BSTR. Format, Quality, Flags and TimeOut are plain 32-bit ints whose
        /// values the managed declaration does not constrain.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        void SaveStillBitmap([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Format, [System.Runtime.InteropServices.In()] int Quality, [System.Runtime.InteropServices.In()] int Flags, [System.Runtime.InteropServices.In()] int TimeOut);

        /// <summary>
        /// OpenLogFile and CloseLogFile, DispIds 79 and 80, are the two members that this
        /// interface, IltmmConvertCtrl12 and IltmmConvertCtrl11 carry beyond IltmmConvertCtrl10.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        void OpenLogFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(80)]
        void CloseLogFile();
    }

    /// <summary>
    /// Oldest level, with only the six basic members. It derives from no other interface and is the
    /// base of IltmmConvertCtrl2, so code holding it can call only these methods.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("00150B13-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IltmmConvertCtrl1
    {

        /// <summary>
        /// The DispIds 5, 6, 7, 10, 24 and 25 match the numbers every other interface in this file
        /// gives the same names, so a late-bound call by DispId behaves alike on any of them.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool HasDialog([System.Runtime.InteropServices.In()] int Dialog);

        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void ShowDialog([System.Runtime.InteropServices.In()] int Dialog, [System.Runtime.InteropServices.In()] int hWnd);

        /// <summary>
        /// The other interfaces also declare these six members first and in this order, so their
        /// first six vtable slots line up with this interface's, although none of them derives from
        /// it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void StartConvert();

        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void StopConvert();

        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void ResetSource();

        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void ResetTarget();
    }

    /// <summary>
    /// This is the level that IltmmConvertCtrl11 extends. It has every member of the higher levels
    /// except OpenLogFile and CloseLogFile, and it lists them from HasDialog on rather than only
    /// its own additions, as a ComImport interface must.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("00150BA0-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IltmmConvertCtrl10 : LTMMLib.IltmmConvertCtrl9
    {

        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool HasDialog([System.Runtime.InteropServices.In()] int Dialog);

        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void ShowDialog([System.Runtime.InteropServices.In()] int Dialog, [System.Runtime.InteropServices.In()] int hWnd);

        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void StartConvert();

        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void StopConvert();

        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void ResetSource();

        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void ResetTarget();

        /// <summary>
        /// Interface-typed returns come wrapped in a runtime callable wrapper. The caller may
        /// release it early with Marshal.ReleaseComObject; otherwise the native reference is
        /// released only when the wrapper is finalized.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        object GetSubObject([System.Runtime.InteropServices.In()] int ObjType);

        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void EditGraph();

        [System.Runtime.InteropServices.DispIdAttribute(42)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([System.Runtime.InteropServices.In()] int ObjType);

        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void SaveSettingsToStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object TargetStream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void SaveSettingsToFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string TargetFile, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void LoadSettingsFromStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object sourcestream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(53)]
        void LoadSettingsFromFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sourcefile, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(54)]
        bool CanSaveObjectSettings([System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(58)]
        double EstimateOutputSize([System.Runtime.InteropServices.In()] double Duration);

        [System.Runtime.InteropServices.DispIdAttribute(59)]
        int EstimateOutputBitRate();

        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void PauseConvert();

        [System.Runtime.InteropServices.DispIdAttribute(61)]
        void RunConvert();

        [System.Runtime.InteropServices.DispIdAttribute(65)]
        void ToggleFullScreenMode();

        [System.Runtime.InteropServices.DispIdAttribute(72)]
        void SetVideoWindowPos([System.Runtime.InteropServices.In()] int Left, [System.Runtime.InteropServices.In()] int Top, [System.Runtime.InteropServices.In()] int Width, [System.Runtime.InteropServices.In()] int Height);

        /// <summary>
        /// SaveStillBitmap is the last slot at this level, so IltmmConvertCtrl11 can append
        /// OpenLogFile and CloseLogFile after it without moving any earlier slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(76)]
        void SaveStillBitmap([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Format, [System.Runtime.InteropServices.In()] int Quality, [System.Runtime.InteropServices.In()] int Flags, [System.Runtime.InteropServices.In()] int TimeOut);
    }


    /// <summary>
    /// Adds logging to IltmmConvertCtrl10 by repeating its whole member list in the same order and
    /// then appending OpenLogFile and CloseLogFile as the last two slots.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("00150BA4-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IltmmConvertCtrl11 : LTMMLib.IltmmConvertCtrl10
    {

        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool HasDialog([System.Runtime.InteropServices.In()] int Dialog);

        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void ShowDialog([System.Runtime.InteropServices.In()] int Dialog, [System.Runtime.InteropServices.In()] int hWnd);

        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void StartConvert();

        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void StopConvert();

        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void ResetSource();

        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void ResetTarget();

        /// <summary>
        /// The DispIds of the sub-object members stay at 27, 28 and 42 at every level that has
        /// them, so late-bound callers need no per-level table.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        object GetSubObject([System.Runtime.InteropServices.In()] int ObjType);

        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void EditGraph();

        [System.Runtime.InteropServices.DispIdAttribute(42)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([System.Runtime.InteropServices.In()] int ObjType);

        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void SaveSettingsToStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object TargetStream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void SaveSettingsToFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string TargetFile, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void LoadSettingsFromStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object sourcestream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(53)]
        void LoadSettingsFromFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sourcefile, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(54)]
        bool CanSaveObjectSettings([System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(58)]
        double EstimateOutputSize([System.Runtime.InteropServices.In()] double Duration);

        [System.Runtime.InteropServices.DispIdAttribute(59)]
        int EstimateOutputBitRate();

        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void PauseConvert();

        [System.Runtime.InteropServices.DispIdAttribute(61)]
        void RunConvert();

        [System.Runtime.InteropServices.DispIdAttribute(65)]
        void ToggleFullScreenMode();

        [System.Runtime.InteropServices.DispIdAttribute(72)]
        void SetVideoWindowPos([System.Runtime.InteropServices.In()] int Left, [System.Runtime.InteropServices.In()] int Top, [System.Runtime.InteropServices.In()] int Width, [System.Runtime.InteropServices.In()] int Height);

        [System.Runtime.InteropServices.DispIdAttribute(76)]
        void SaveStillBitmap([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Format, [System.Runtime.InteropServices.In()] int Quality, [System.Runtime.InteropServices.In()] int Flags, [System.Runtime.InteropServices.In()] int TimeOut);

        /// <summary>
        /// Appended last so every earlier slot keeps the position it has in IltmmConvertCtrl10.
        /// Declaring these two members earlier would shift the later slots and break early-bound
        /// calls made through this interface.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(79)]
        void OpenLogFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(80)]
        void CloseLogFile();
    }

    /// <summary>
    /// Repeats IltmmConvertCtrl11 member for member, with the same DispIds and order, under its own
    /// Guid. A cast to this type succeeds only if the native object answers QueryInterface for that
    /// Guid.
    /// </summary>
    [System.Runtime.InteropServices.ComImportAttribute()]
    [System.Runtime.InteropServices.GuidAttribute("00150BB0-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [System.Runtime.InteropServices.TypeLibTypeAttribute(System.Runtime.InteropServices.TypeLibTypeFlags.FDual | System.Runtime.InteropServices.TypeLibTypeFlags.FDispatchable)]
    public interface IltmmConvertCtrl12 : LTMMLib.IltmmConvertCtrl11
    {
        /// <summary>
        /// Redeclaring a base member with the same signature hides it in C#, so calls through an
        /// IltmmConvertCtrl12 reference bind to this interface's slot and not to the one in
        /// IltmmConvertCtrl11.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(5)]
        bool HasDialog([System.Runtime.InteropServices.In()] int Dialog);

        [System.Runtime.InteropServices.DispIdAttribute(6)]
        void ShowDialog([System.Runtime.InteropServices.In()] int Dialog, [System.Runtime.InteropServices.In()] int hWnd);

        [System.Runtime.InteropServices.DispIdAttribute(7)]
        void StartConvert();

        [System.Runtime.InteropServices.DispIdAttribute(10)]
        void StopConvert();

        [System.Runtime.InteropServices.DispIdAttribute(24)]
        void ResetSource();

        [System.Runtime.InteropServices.DispIdAttribute(25)]
        void ResetTarget();

        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)]
        object GetSubObject([System.Runtime.InteropServices.In()] int ObjType);

        [System.Runtime.InteropServices.DispIdAttribute(28)]
        void EditGraph();

        [System.Runtime.InteropServices.DispIdAttribute(42)]
        [return: System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([System.Runtime.InteropServices.In()] int ObjType);

        /// <summary>
        /// The settings members keep DispIds 50 to 54 in the same order at every level that has
        /// them, so stream and file variants stay paired slot by slot.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(50)]
        void SaveSettingsToStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object TargetStream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(51)]
        void SaveSettingsToFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string TargetFile, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(52)]
        void LoadSettingsFromStream([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IUnknown)] object sourcestream, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(53)]
        void LoadSettingsFromFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string sourcefile, [System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(54)]
        bool CanSaveObjectSettings([System.Runtime.InteropServices.In()] int Flags);

        [System.Runtime.InteropServices.DispIdAttribute(58)]
        double EstimateOutputSize([System.Runtime.InteropServices.In()] double Duration);

        [System.Runtime.InteropServices.DispIdAttribute(59)]
        int EstimateOutputBitRate();

        [System.Runtime.InteropServices.DispIdAttribute(60)]
        void PauseConvert();

        /// <summary>
        /// RunConvert and PauseConvert keep the slot order they have in IltmmConvertCtrl11;
        /// swapping these two declarations would swap the native methods that early-bound calls
        /// reach.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(61)]
        void RunConvert();

        [System.Runtime.InteropServices.DispIdAttribute(65)]
        void ToggleFullScreenMode();

        [System.Runtime.InteropServices.DispIdAttribute(72)]
        void SetVideoWindowPos([System.Runtime.InteropServices.In()] int Left, [System.Runtime.InteropServices.In()] int Top, [System.Runtime.InteropServices.In()] int Width, [System.Runtime.InteropServices.In()] int Height);

        [System.Runtime.InteropServices.DispIdAttribute(76)]
        void SaveStillBitmap([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Format, [System.Runtime.InteropServices.In()] int Quality, [System.Runtime.InteropServices.In()] int Flags, [System.Runtime.InteropServices.In()] int TimeOut);

        [System.Runtime.InteropServices.DispIdAttribute(79)]
        void OpenLogFile([System.Runtime.InteropServices.In()] [System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)] string FileName, [System.Runtime.InteropServices.In()] int Flags);

        /// <summary>
        /// CloseLogFile takes no arguments, and being declared last puts it in the final slot,
        /// where IltmmConvertCtrl11 also places it.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(80)]
        void CloseLogFile();
    }
}
