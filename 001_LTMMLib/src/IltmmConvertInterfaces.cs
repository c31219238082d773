/*
 * Declares a chain of dual COM interfaces through which managed code drives a conversion object,
 * either early-bound through its vtable or late-bound through IDispatch by DispId. Each interface
 * derives from an earlier one and redeclares the members it carries over, in the same order and
 * with the same DispIds. A ComImport interface's vtable is built only from the members it declares
 * itself, placed after the seven IUnknown and IDispatch slots of a dual interface. Casting a
 * runtime callable wrapper to one of these types performs a QueryInterface for that type's Guid,
 * so the cast throws InvalidCastException if the object lacks it. PreserveSig stays at its default
 * of false, so a failing HRESULT surfaces as an exception and the declared return type is the
 * retval.
 */
namespace LTMMLib
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// interface IltmmConvert10
    /// </summary>
    [ComImport()]
    [Guid("00150B9F-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvert10 : IltmmConvert9
    {
        /// <summary>
        /// The bool result is marshaled as VARIANT_BOOL, the COM interop default for bool, so any
        /// nonzero value from the object reads as true. Dialog is an integer code passed through
        /// unchanged, and its valid values are defined by the COM object.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool HasDialog([In] int Dialog);
        
        /// <summary>
        /// The window handle travels as a 32-bit int, so a caller converts a handle's value to int
        /// before the call. Calling HasDialog with the same Dialog code first tells a caller
        /// whether this call applies; any failure HRESULT from the object arrives as an exception.
        /// </summary>
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowDialog([In] int Dialog, [In] int hWnd);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartConvert();
        
        /// <summary>
        /// Both arguments are plain ints handed to the object as given. Nothing is stored on the
        /// managed side, so the object alone keeps the window and message it was told about.
        /// </summary>
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNotifyWindow([In] int hWnd, [In] int Msg);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StopConvert();
        
        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetSource();
        
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetTarget();
        
        /// <summary>
        /// The result is marshaled as a raw IUnknown and wrapped in a runtime callable wrapper. The
        /// caller must cast it to the interface it needs, and each cast performs a QueryInterface
        /// that throws InvalidCastException if the sub-object does not support that interface.
        /// </summary>
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject([In] int ObjType);
        
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void EditGraph();
        
        /// <summary>
        /// Takes the same ObjType as GetSubObject but marshals the result as IDispatch, which suits
        /// late-bound callers. Its position after EditGraph fixes its vtable slot, so moving or
        /// inserting a member above it would shift every later early-bound call onto the wrong
        /// method.
        /// </summary>
        [DispId(43)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([In] int ObjType);
        
        /// <summary>
        /// TargetStream is typed as object and marshaled as IUnknown, so the compiler does not
        /// check the stream type. A managed object passed here is exposed to the object through a
        /// COM callable wrapper.
        /// </summary>
        [DispId(50)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveSettingsToStream([In()] [MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
        
        /// <summary>
        /// The path is marshaled as a BSTR that the interop layer allocates before the call and
        /// frees after it returns.
        /// </summary>
        [DispId(51)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveSettingsToFile([In()] [MarshalAs(UnmanagedType.BStr)] string TargetFile, [In] int Flags);
        
        [DispId(52)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadSettingsFromStream([In()] [MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
        
        [DispId(53)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadSettingsFromFile([In()] [MarshalAs(UnmanagedType.BStr)] string sourcefile, [In] int Flags);
        
        /// <summary>
        /// Returns a VARIANT_BOOL like HasDialog; the meaning of the Flags bits is set by the COM
        /// object, not by this declaration.
        /// </summary>
        [DispId(54)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool CanSaveObjectSettings([In] int Flags);
        
        /// <summary>
        /// Duration and the returned estimate are doubles passed by value, and their units are
        /// defined by the COM object.
        /// </summary>
        [DispId(58)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double EstimateOutputSize([In] double Duration);
        
        [DispId(59)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int EstimateOutputBitRate();
        
        /// <summary>
        /// These interfaces hold no state on the managed side, so any rule about the order of
        /// StartConvert, PauseConvert, RunConvert and StopConvert is enforced by the object itself
        /// and shows up here only as an exception from a failing HRESULT.
        /// </summary>
        [DispId(60)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PauseConvert();
        
        [DispId(61)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RunConvert();
        
        [DispId(65)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ToggleFullScreenMode();
        
        /// <summary>
        /// The four coordinates are ints in Left, Top, Width, Height order. Because they share one
        /// type, swapped arguments still compile, so call sites should keep this order.
        /// </summary>
        [DispId(72)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetVideoWindowPos([In] int Left, [In] int Top, [In] int Width, [In] int Height);
        
        /// <summary>
        /// All five parameters are positional in the vtable call and the COM object interprets
        /// Format, Quality, Flags and TimeOut. Only FileName needs conversion, as a BSTR.
        /// </summary>
        [DispId(76)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveStillBitmap([In()] [MarshalAs(UnmanagedType.BStr)] string FileName, [In] int Format, [In] int Quality, [In] int Flags, [In] int TimeOut);
    }
    
    /// <summary>
    /// interface IltmmConvert11
    /// </summary>
    [ComImport()]
    [Guid("00150BA3-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvert11 : IltmmConvert10
    {
        /// <summary>
        /// Repeats every member of IltmmConvert10 first, in the same order, so their vtable slots
        /// stay at the same offsets. The two log file methods are appended at the end, where adding
        /// them leaves the earlier slots unchanged.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool HasDialog([In] int Dialog);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowDialog([In] int Dialog, [In] int hWnd);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartConvert();
        
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNotifyWindow([In] int hWnd, [In] int Msg);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StopConvert();
        
        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetSource();
        
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetTarget();
        
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject([In] int ObjType);
        
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void EditGraph();
        
        [DispId(43)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([In] int ObjType);
        
        [DispId(50)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveSettingsToStream([In()] [MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
        
        [DispId(51)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveSettingsToFile([In()] [MarshalAs(UnmanagedType.BStr)] string TargetFile, [In] int Flags);
        
        [DispId(52)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadSettingsFromStream([In()] [MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
        
        [DispId(53)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadSettingsFromFile([In()] [MarshalAs(UnmanagedType.BStr)] string sourcefile, [In] int Flags);
        
        [DispId(54)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool CanSaveObjectSettings([In] int Flags);
        
        [DispId(58)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double EstimateOutputSize([In] double Duration);
        
        [DispId(59)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int EstimateOutputBitRate();
        
        [DispId(60)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PauseConvert();
        
        [DispId(61)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RunConvert();
        
        [DispId(65)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ToggleFullScreenMode();
        
        [DispId(72)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetVideoWindowPos([In] int Left, [In] int Top, [In] int Width, [In] int Height);
        
        [DispId(76)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveStillBitmap([In()] [MarshalAs(UnmanagedType.BStr)] string FileName, [In] int Format, [In] int Quality, [In] int Flags, [In] int TimeOut);
        
        /// <summary>
        /// New relative to IltmmConvert10, with DispIds 79 and 80 continuing after
        /// SaveStillBitmap's 76. FileName goes across as a BSTR, and CloseLogFile takes no
        /// arguments.
        /// </summary>
        [DispId(79)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OpenLogFile([In()] [MarshalAs(UnmanagedType.BStr)] string FileName, [In] int Flags);
        
        [DispId(80)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CloseLogFile();
    }
    
    /// <summary>
    /// interface IltmmConvert12
    /// </summary>
    [ComImport()]
    [Guid("00150BAF-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvert12 : IltmmConvert11
    {
        /// <summary>
        /// Declares the same members, order and DispIds as IltmmConvert11 and differs only by its
        /// Guid. A successful cast to this type is therefore the only thing that tells a caller the
        /// object implements it.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool HasDialog([In] int Dialog);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowDialog([In] int Dialog, [In] int hWnd);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartConvert();
        
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNotifyWindow([In] int hWnd, [In] int Msg);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StopConvert();
        
        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetSource();
        
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetTarget();
        
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject([In] int ObjType);
        
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void EditGraph();
        
        [DispId(43)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([In] int ObjType);
        
        [DispId(50)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveSettingsToStream([In()] [MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
        
        [DispId(51)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveSettingsToFile([In()] [MarshalAs(UnmanagedType.BStr)] string TargetFile, [In] int Flags);
        
        [DispId(52)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadSettingsFromStream([In()] [MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
        
        [DispId(53)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void LoadSettingsFromFile([In()] [MarshalAs(UnmanagedType.BStr)] string sourcefile, [In] int Flags);
        
        [DispId(54)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool CanSaveObjectSettings([In] int Flags);
        
        [DispId(58)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        double EstimateOutputSize([In] double Duration);
        
        [DispId(59)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        int EstimateOutputBitRate();
        
        [DispId(60)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void PauseConvert();
        
        [DispId(61)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void RunConvert();
        
        [DispId(65)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ToggleFullScreenMode();
        
        [DispId(72)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetVideoWindowPos([In] int Left, [In] int Top, [In] int Width, [In] int Height);
        
        [DispId(76)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SaveStillBitmap([In()] [MarshalAs(UnmanagedType.BStr)] string FileName, [In] int Format, [In] int Quality, [In] int Flags, [In] int TimeOut);
        
        [DispId(79)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void OpenLogFile([In()] [MarshalAs(UnmanagedType.BStr)] string FileName, [In] int Flags);
        
        [DispId(80)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void CloseLogFile();
    }
    
    /// <summary>
    /// interface IltmmConvert2
    /// </summary>
    [ComImport()]
    [Guid("00150B33-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvert2 : IltmmConvert1
    {
        /// <summary>
        /// Derives from IltmmConvert1 and declares the nine methods from HasDialog through
        /// EditGraph. The DispIds are not contiguous (5, 6, 7, 10, 11, 25, 26, 28, 29) and must
        /// match the object's values exactly, because late-bound calls look members up by these
        /// numbers.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool HasDialog([In] int Dialog);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowDialog([In] int Dialog, [In] int hWnd);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartConvert();
        
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNotifyWindow([In] int hWnd, [In] int Msg);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StopConvert();
        
        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetSource();
        
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetTarget();
        
        /// <summary>
        /// In this older interface the sub-object can be obtained only as IUnknown. The IDispatch
        /// variant first appears in IltmmConvert4.
        /// </summary>
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject([In] int ObjType);
        
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void EditGraph();
    }
    
    /// <summary>
    /// interface IltmmConvert3
    /// </summary>
    [ComImport()]
    [Guid("00150B3F-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvert3 : IltmmConvert2
    {
        /// <summary>
        /// Has the same member list, order and DispIds as IltmmConvert2, with only the Guid
        /// changed. Early-bound calls through either type therefore land on the same vtable
        /// offsets.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool HasDialog([In] int Dialog);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowDialog([In] int Dialog, [In] int hWnd);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartConvert();
        
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNotifyWindow([In] int hWnd, [In] int Msg);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StopConvert();
        
        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetSource();
        
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetTarget();
        
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject([In] int ObjType);
        
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void EditGraph();
    }
    
    /// <summary>
    /// interface IltmmConvert4
    /// </summary>
    [ComImport()]
    [Guid("00150B4D-B1BA-11CE-ABC6-F5B2E79D9E3F")]
    [TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface IltmmConvert4 : IltmmConvert3
    {
        /// <summary>
        /// Keeps the IltmmConvert3 members in the same order before adding GetSubObjectDispatch.
        /// Reordering any of them would make early-bound calls reach a different method than the
        /// one named.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        bool HasDialog([In] int Dialog);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ShowDialog([In] int Dialog, [In] int hWnd);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StartConvert();
        
        [DispId(10)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void SetNotifyWindow([In] int hWnd, [In] int Msg);
        
        [DispId(11)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void StopConvert();
        
        [DispId(25)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetSource();
        
        [DispId(26)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void ResetTarget();
        
        [DispId(28)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetSubObject([In] int ObjType);
        
        [DispId(29)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        void EditGraph();
        
        /// <summary>
        /// First interface in the chain to declare GetSubObjectDispatch. It is appended after
        /// EditGraph, so the earlier slots keep the offsets they have in IltmmConvert3, and
        /// IltmmConvert10 and later repeat it at the same position.
        /// </summary>
        [DispId(43)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        object GetSubObjectDispatch([In] int ObjType);
    }
}
