/*
 * Declares IltmmConvert6, a dual COM interface that extends IltmmConvert5 under its own GUID. It
 * redeclares every inherited member with identical dispatch IDs, so both vtable and late-bound
 * calls resolve. Members map to native slots by declaration order.
 */
namespace LTMMLib;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


[ComImport, Guid("00150B85-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
public interface IltmmConvert6 : IltmmConvert5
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
    /// The order of attributes inside the brackets has no effect; only DispId 28 and this member's
    /// position matter to callers.
    /// </summary>
    [DispId(28), MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IUnknown)]
    object GetSubObject([In] int ObjType);
    [DispId(0x1d), MethodImpl(MethodImplOptions.InternalCall)]
    void EditGraph();
    /// <summary>
    /// Takes the same kind of argument as GetSubObject, but the result is marshaled as IDispatch
    /// instead of IUnknown, giving late-bound callers an object they can invoke by name.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x2b)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object GetSubObjectDispatch([In] int ObjType);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(50)]
    void SaveSettingsToStream([In, MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x33)]
    void SaveSettingsToFile([In, MarshalAs(UnmanagedType.BStr)] string TargetFile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x34)]
    void LoadSettingsFromStream([In, MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x35)]
    void LoadSettingsFromFile([In, MarshalAs(UnmanagedType.BStr)] string sourcefile, [In] int Flags);
    /// <summary>
    /// The bool result is marshaled as a VARIANT_BOOL, the COM interop default for bool parameters
    /// and results.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x36)]
    bool CanSaveObjectSettings([In] int Flags);
}
