/*
 * Declares IltmmConvert8, a dual COM interface that extends IltmmConvert7 with two estimation
 * members after the redeclared inherited ones. Appending them last keeps the earlier slots at the
 * positions the base interface uses, so the layout still lines up for code that sees only the base
 * interface.
 */
namespace LTMMLib;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


[ComImport, Guid("00150B97-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
public interface IltmmConvert8 : IltmmConvert7
{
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
    /// Returns the sub-object as a raw IUnknown wrapped by the runtime; callers cast it to the
    /// interface they expect.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(28)]
    [return: MarshalAs(UnmanagedType.IUnknown)]
    object GetSubObject([In] int ObjType);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1d)]
    void EditGraph();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x2b)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object GetSubObjectDispatch([In] int ObjType);
    [DispId(50), MethodImpl(MethodImplOptions.InternalCall)]
    void SaveSettingsToStream([In, MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x33)]
    void SaveSettingsToFile([In, MarshalAs(UnmanagedType.BStr)] string TargetFile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x34)]
    void LoadSettingsFromStream([In, MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x35)]
    void LoadSettingsFromFile([MarshalAs(UnmanagedType.BStr), In] string sourcefile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x36)]
    bool CanSaveObjectSettings([In] int Flags);
    /// <summary>
    /// DispId 0x3a is 58, which leaves 55 through 57 unused between CanSaveObjectSettings (0x36,
    /// 54) and this member. Duration and the result are doubles passed by value.
    /// </summary>
    [DispId(0x3a), MethodImpl(MethodImplOptions.InternalCall)]
    double EstimateOutputSize([In] double Duration);
    /// <summary>
    /// DispId 0x3b is 59. The int result comes back through the native out parameter, and a failing
    /// HRESULT throws instead of returning.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3b)]
    int EstimateOutputBitRate();
}
