/*
 * Declares a dual COM interface through which managed code drives a native conversion object,
 * either by vtable slot or by IDispatch dispatch ID. The runtime supplies every body. PreserveSig
 * is not set, so a failing HRESULT surfaces as a COMException, and a declared return value comes
 * from the native out parameter.
 */
namespace LTMMLib;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


/// <summary>
/// Dual, dispatchable COM interface.
/// Interop does not merge base interface members into this vtable, so every inherited method is
/// declared again here.
/// </summary>
[ComImport, Guid("00150B6B-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
public interface IltmmConvert5 : IltmmConvert4
{
    /// <summary>
    /// Vtable callers reach this member by its position in the declaration list, so reordering
    /// members here redirects calls to other native slots. DispId 5 serves late-bound callers only.
    /// The bool result is marshaled as a VARIANT_BOOL, the COM interop default.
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
    [MethodImpl(MethodImplOptions.InternalCall), DispId(28)]
    [return: MarshalAs(UnmanagedType.IUnknown)]
    object GetSubObject([In] int ObjType);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1d)]
    void EditGraph();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x2b)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object GetSubObjectDispatch([In] int ObjType);
    /// <summary>
    /// The DispIds run 50, then 0x33 to 0x36 (51 to 54), so the five settings members hold
    /// consecutive dispatch IDs.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(50)]
    void SaveSettingsToStream([In, MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x33)]
    void SaveSettingsToFile([In, MarshalAs(UnmanagedType.BStr)] string TargetFile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x34)]
    void LoadSettingsFromStream([In, MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x35)]
    void LoadSettingsFromFile([In, MarshalAs(UnmanagedType.BStr)] string sourcefile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x36)]
    bool CanSaveObjectSettings([In] int Flags);
}
