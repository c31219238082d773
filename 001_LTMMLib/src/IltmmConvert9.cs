/*
 * Declares IltmmConvert9, a dual COM interface that extends IltmmConvert8 by appending
 * PauseConvert and RunConvert after the full set of redeclared inherited members. Vtable order
 * follows declaration order, so the two new methods take the last slots and every earlier member
 * keeps its position. Late-bound callers use the dispatch IDs, which match those of the base
 * interfaces.
 */
namespace LTMMLib;

using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;


[ComImport, Guid("00150B9D-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
public interface IltmmConvert9 : IltmmConvert8
{
    [MethodImpl(MethodImplOptions.InternalCall), DispId(5)]
    bool HasDialog([In] int Dialog);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(6)]
    void ShowDialog([In] int Dialog, [In] int hWnd);
    /// <summary>
    /// StartConvert keeps DispId 7 and its slot, separate from RunConvert at 61, so late-bound
    /// callers that name either one reach distinct methods.
    /// </summary>
    [DispId(7), MethodImpl(MethodImplOptions.InternalCall)]
    void StartConvert();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(10)]
    void SetNotifyWindow([In] int hWnd, [In] int Msg);
    [DispId(11), MethodImpl(MethodImplOptions.InternalCall)]
    void StopConvert();
    [DispId(25), MethodImpl(MethodImplOptions.InternalCall)]
    void ResetSource();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(26)]
    void ResetTarget();
    [MethodImpl(MethodImplOptions.InternalCall), DispId(28)]
    [return: MarshalAs(UnmanagedType.IUnknown)]
    object GetSubObject([In] int ObjType);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x1d)]
    void EditGraph();
    [DispId(0x2b), MethodImpl(MethodImplOptions.InternalCall)]
    [return: MarshalAs(UnmanagedType.IDispatch)]
    object GetSubObjectDispatch([In] int ObjType);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(50)]
    void SaveSettingsToStream([In, MarshalAs(UnmanagedType.IUnknown)] object TargetStream, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x33)]
    void SaveSettingsToFile([MarshalAs(UnmanagedType.BStr), In] string TargetFile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x34)]
    void LoadSettingsFromStream([In, MarshalAs(UnmanagedType.IUnknown)] object sourcestream, [In] int Flags);
    [DispId(0x35), MethodImpl(MethodImplOptions.InternalCall)]
    void LoadSettingsFromFile([MarshalAs(UnmanagedType.BStr), In] string sourcefile, [In] int Flags);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x36)]
    bool CanSaveObjectSettings([In] int Flags);
    [DispId(0x3a), MethodImpl(MethodImplOptions.InternalCall)]
    double EstimateOutputSize([In] double Duration);
    [MethodImpl(MethodImplOptions.InternalCall), DispId(0x3b)]
    int EstimateOutputBitRate();
    /// <summary>
    /// DispId 60 is written in decimal and the next as 0x3d, which is 61. The two new members
    /// therefore sit consecutively after EstimateOutputBitRate at 59.
    /// </summary>
    [MethodImpl(MethodImplOptions.InternalCall), DispId(60)]
    void PauseConvert();
    /// <summary>
    /// Like the other void members, it reports failure only through a COMException raised from its
    /// HRESULT.
    /// </summary>
    [DispId(0x3d), MethodImpl(MethodImplOptions.InternalCall)]
    void RunConvert();
}
