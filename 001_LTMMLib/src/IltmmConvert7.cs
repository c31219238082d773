/*
 * Declares IltmmConvert7, which extends IltmmConvert6 under a new GUID with the same member list.
 * Each member is repeated with the same dispatch ID, so a cast to this interface reaches the same
 * native methods in the same slot order.
 */
namespace LTMMLib;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


[ComImport, Guid("00150B8F-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
public interface IltmmConvert7 : IltmmConvert6
{
    /// <summary>
    /// The int parameter is marked [In], so it is copied to native code and nothing is written
    /// back.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
    bool HasDialog([In] int Dialog);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
    void ShowDialog([In] int Dialog, [In] int hWnd);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(7)]
    void StartConvert();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
    void SetNotifyWindow([In] int hWnd, [In] int Msg);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(11)]
    void StopConvert();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(25)]
    void ResetSource();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(26)]
    void ResetTarget();
    /// <summary>
    /// DispId 28 is written in decimal, while neighbors such as 0x1d (29) and 0x2b (43) are
    /// hexadecimal. Compare numeric values, not spellings, when checking for clashes.
    /// </summary>
    [DispId(28), MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IUnknown)]
    object GetSubObject([In] int ObjType);
    [DispId(0x1d), MethodImpl(MethodImplOptions.InternalCall)]
    void EditGraph();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x2b)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object GetSubObjectDispatch([In] int ObjType);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(50)]
    void SaveSettingsToStream([In, MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
    /// <summary>
    /// The path is marshaled as a BSTR allocated for the call; a null string is passed as a null
    /// BSTR.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x33)]
    void SaveSettingsToFile([MarshalAs(UnmanagedType.BStr), In] string TargetFile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x34)]
    void LoadSettingsFromStream([In, MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x35)]
    void LoadSettingsFromFile([MarshalAs(UnmanagedType.BStr), In] string sourcefile, [In] int Flags);
    [DispId(0x36), MethodImpl(MethodImplOptions.InternalCall)]
    bool CanSaveObjectSettings([In] int Flags);
}
