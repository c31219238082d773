/*
 * Declares managed views of existing COM interfaces, each bound to its COM counterpart by the IID
 * in its Guid attribute; the file holds no implementation. Every interface except
 * IltmmStreamMoniker is dual, so a call can go through the vtable in declaration order or through
 * IDispatch by each method's DispId. The collection interfaces share an Item/Find/Refresh shape.
 * The plural target-format interfaces and IltmmTargetFormat redeclare inherited members with new
 * so those members get slots in the derived interface.
 */
using System;
using System.Runtime.InteropServices;
 
namespace LTMMLib
{
/// <summary>
/// The Guid must equal the IID the COM object accepts in QueryInterface, or a cast to this
/// interface throws InvalidCastException. No InterfaceType is given, so the runtime treats the
/// interface as dual, and reordering methods would move their vtable slots.
/// </summary>
[ComImport, Guid("00150B07-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
public interface IltmmProcessor1
{
	/// <summary>
	/// DispId is the member ID used for IDispatch calls and must match the COM side's ID, whatever
	/// position the method has here.
	/// </summary>
	[DispId(3)]
	bool HasDialog([In] int Dialog);
	/// <summary>
	/// PreserveSig is not set, so a failing HRESULT from ShowDialog is raised as a COMException and
	/// is not returned.
	/// </summary>
	[DispId(4)]
	void ShowDialog([In] int Dialog, [In] int hWnd);
}

[ComImport, TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), Guid("00150B08-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmProcessors
{
	[DispId(2)]
	ltmmProcessor Item([In] int Index);

	[DispId(4)]
	int Find([In, MarshalAs(UnmanagedType.BStr)] string Name);

	[DispId(5)]
	void Refresh();

	[DispId(6)]
	void Remove([In] int Index);
	[DispId(7)]
	void Add([In, MarshalAs(UnmanagedType.Interface)] ltmmProcessor Item, [In] int Index);

	[DispId(8)]
	void RemoveAll();
}

[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport, Guid("00150B2E-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmRenderers
{
	[DispId(2)]
	ltmmRenderer Item([In] int Index);
	[DispId(5)]
	int Find([In, MarshalAs(UnmanagedType.BStr)] string Name);

	[DispId(6)]
	void Refresh();
}

[Guid("00150B0D-B1BA-11CE-ABC6-F5B2E79D9E3F"), ComImport, TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
public interface IltmmSampleSource
{
	[DispId(1)]
	ltmmMediaType GetMediaType();

	[DispId(2)]
	void SetMediaType([In, MarshalAs(UnmanagedType.Interface)] ltmmMediaType MediaType);

	/// <summary>
	/// GetSampleBuffer returns an ltmmMediaSample, the same type DeliverSample accepts, and each of
	/// the three delivery calls carries an int TimeOut.
	/// </summary>
	[DispId(3)]
	ltmmMediaSample GetSampleBuffer([In] int TimeOut);

	[DispId(4)]
	void DeliverSample([In] int TimeOut, [In, MarshalAs(UnmanagedType.Interface)] ltmmMediaSample MediaSample);

	[DispId(5)]
	void DeliverEndOfStream([In] int TimeOut);
}

[Guid("00150B0E-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport]
public interface IltmmSampleTarget
{
	[DispId(1)]
	void SetAcceptedMediaType([In, MarshalAs(UnmanagedType.Interface)] ltmmMediaType pMediaType);
	/// <summary>
	/// GetAcceptedMediaType reads back the value set through SetAcceptedMediaType, while
	/// GetConnectedMediaType is a separate query with no setter here.
	/// </summary>
	[DispId(2)]
	ltmmMediaType GetAcceptedMediaType();

	[DispId(3)]
	ltmmMediaType GetConnectedMediaType();

	[DispId(4)]
	ltmmMediaSample GetSample([In] int lTimeout);
}

/// <summary>
/// InterfaceIsIUnknown makes this interface vtable-only, with no IDispatch and so no DispIds. Its
/// slots follow the three IUnknown methods in declaration order, so SetStream must stay before
/// GetStream.
/// </summary>
[ComImport, Guid("00150B5A-B1BA-11CE-ABC6-F5B2E79D9E3F"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
public interface IltmmStreamMoniker
{
	void SetStream([In, MarshalAs(UnmanagedType.Interface)] IStream pStream);

	void GetStream([MarshalAs(UnmanagedType.Interface)] out IStream ppStream);
}

[ComImport, Guid("00150BA2-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
public interface IltmmSupportManager
{
	/// <summary>
	/// IsSupportLocked and UnlockSupport take the same int Support selector, and UnlockSupport
	/// sends its Key as a BSTR.
	/// </summary>
	[DispId(1)]
	bool IsSupportLocked([In] int Support);
	[DispId(2)]
	void UnlockSupport([In] int Support, [In, MarshalAs(UnmanagedType.BStr)] string Key);
}

[ComImport, TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), Guid("00150B58-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmTVTuner
{
	/// <summary>
	/// SetChannel takes the channel together with separate video and audio sub-channel numbers in
	/// one call.
	/// </summary>
	[DispId(1)]
	void SetChannel([In] int Channel, [In] int VideoSubChannel, [In] int AudioSubChannel);

	[DispId(9)]
	void Logon([In] int hCurrentUser);

	[DispId(10)]
	void Logout();

	[DispId(16)]
	int AutoTune([In] int Channel);

	[DispId(17)]
	void StoreAutoTune();

	/// <summary>
	/// SetInputType and GetInputType are keyed by the same int Index.
	/// </summary>
	[DispId(19)]
	void SetInputType([In] int Index, [In] int InputType);

	[DispId(20)]
	int GetInputType([In] int Index);
}

[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport, Guid("00150B46-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmTargetDevices
{
	[DispId(2)]
	ltmmTargetDevice Item([In] int Index);

	[DispId(5)]
	int Find([In, MarshalAs(UnmanagedType.BStr)] string Name);

	[DispId(6)]
	void Refresh();
}

/// <summary>
/// For ComImport interfaces the runtime gives a derived interface no slots for its base members.
/// IsValidCompressor is therefore redeclared with new to take the first slot here, and the four
/// cache members follow it in order.
/// </summary>
[Guid("00150B9B-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport]
public interface IltmmTargetFormat : IltmmTargetFormat2
{
	#region IltmmTargetFormat2 methods

	[DispId(11)]
	new int IsValidCompressor([In, MarshalAs(UnmanagedType.BStr)] string Name);

	#endregion IltmmTargetFormat2 methods

	[DispId(15)]
	[return: MarshalAs(UnmanagedType.IUnknown)]
	object GetCacheObject([In] int ObjType);

	[DispId(16)]
	[return: MarshalAs(UnmanagedType.IDispatch)]
	object GetCacheObjectDispatch([In] int ObjType);

	[DispId(17)]
	bool HasCacheDialog([In] int Dialog);

	[DispId(18)]
	void ShowCacheDialog([In] int Dialog, [In] int hWnd);
}

[Guid("00150B93-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport]
public interface IltmmTargetFormat2 : IltmmTargetFormat1
{
	#region IltmmTargetFormat2 methods

	/// <summary>
	/// This DispId 11 matches the redeclaration in IltmmTargetFormat, so a late-bound call reaches
	/// the same member through either interface.
	/// </summary>
	[DispId(11)]
	int IsValidCompressor([In, MarshalAs(UnmanagedType.BStr)] string Name);

	#endregion IltmmTargetFormat2 methods
}

/// <summary>
/// The Formats1 members are repeated with the same DispIds 2, 5, 6, 7 and 8 as in
/// IltmmTargetFormats1 and IltmmTargetFormats2, because the base slots are not inherited.
/// </summary>
[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport, Guid("00150B9C-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmTargetFormats : IltmmTargetFormats2
{
	#region IltmmTargetFormats1 methods

	[DispId(2)]
	new ltmmTargetFormat Item([In] int Index);

	[DispId(5)]
	new int Find([In, MarshalAs(UnmanagedType.BStr)] string Name);
	
	[DispId(6)]
	new void Remove([In] int Index);
	[DispId(7)]
	new void Add([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int Index);
	
	[DispId(8)]
	new void RemoveAll();

	#endregion IltmmTargetFormats1 methods
}

[Guid("00150B44-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport]
public interface IltmmTargetFormats1
{
	[DispId(2)]
	ltmmTargetFormat Item([In] int Index);

	[DispId(5)]
	int Find([In, MarshalAs(UnmanagedType.BStr)] string Name);

	[DispId(6)]
	void Remove([In] int Index);
	/// <summary>
	/// Add takes a format Name string plus an Index, unlike IltmmProcessors.Add, which takes an
	/// object.
	/// </summary>
	[DispId(7)]
	void Add([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int Index);

	[DispId(8)]
	void RemoveAll();
}

[Guid("00150B94-B1BA-11CE-ABC6-F5B2E79D9E3F"), TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport]
public interface IltmmTargetFormats2 : IltmmTargetFormats1
{
	#region IltmmTargetFormats1 methods

	[DispId(2)]
	new ltmmTargetFormat Item([In] int Index);

	[DispId(5)]
	new int Find([In, MarshalAs(UnmanagedType.BStr)] string Name);
	
	[DispId(6)]
	new void Remove([In] int Index);
	[DispId(7)]
	new void Add([In, MarshalAs(UnmanagedType.BStr)] string Name, [In] int Index);
	
	[DispId(8)]
	new void RemoveAll();

	#endregion IltmmTargetFormats1 methods
}

[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport, Guid("00150B3E-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmVCRControl
{
	[DispId(1)]
	void Play();

	[DispId(2)]
	void Stop();

	[DispId(3)]
	void Pause();

	[DispId(4)]
	void FastForward();

	[DispId(5)]
	void Rewind();

	[DispId(6)]
	void Record();

	[DispId(7)]
	void PauseRecording();

	[DispId(8)]
	void StepForward();

	[DispId(9)]
	void StepBackward();

	[DispId(10)]
	void FastestForward();

	[DispId(11)]
	void SlowestForward();

	[DispId(12)]
	void FastestReverse();

	[DispId(13)]
	void SlowestReverse();

	/// <summary>
	/// ReadTimecode returns an int and SeekTimecode takes an int, so a value read here can be
	/// passed back to seek.
	/// </summary>
	[DispId(14)]
	int ReadTimecode();

	[DispId(15)]
	void SeekTimecode([In] int Timecode);
}

[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), Guid("00150B8A-B1BA-11CE-ABC6-F5B2E79D9E3F"), ComImport]
public interface IltmmVideoFormats
{
	[DispId(2)]
	ltmmVideoFormat Item([In] int Index);

	/// <summary>
	/// This Find is keyed by a SubType string plus Width and Height, not by a single name like the
	/// other Find methods.
	/// </summary>
	[DispId(5)]
	int Find([In, MarshalAs(UnmanagedType.BStr)] string SubType, [In] int Width, [In] int Height);
}

[Guid("00150B82-B1BA-11CE-ABC6-F5B2E79D9E3F"), ComImport, TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable)]
public interface IltmmVideoProcAmp
{
	/// <summary>
	/// GetRange returns five values in one call through out parameters, each marshaled as a pointer
	/// to an int on the COM side.
	/// </summary>
	[DispId(1)]
	void GetRange([In] int property, out int pMin, out int pMax, out int pSteppingDelta, out int pDefault, out int pCapsFlags);

	/// <summary>
	/// Set and Get use the same int property selector, and each carries a Flags value alongside the
	/// value itself.
	/// </summary>
	[DispId(2)]
	void Set([In] int property, [In] int lValue, [In] int Flags);

	[DispId(3)]
	void Get([In] int property, out int lValue, out int Flags);
}

[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FDispatchable), ComImport, Guid("00150B56-B1BA-11CE-ABC6-F5B2E79D9E3F")]
public interface IltmmWMMutualExclusion
{
	/// <summary>
	/// GetStream takes an Index and returns an int, while AddStream and RemoveStream take a
	/// StreamNum.
	/// </summary>
	[DispId(1)]
	int GetStream([In] int Index);

	[DispId(3)]
	void AddStream([In] int StreamNum);

	[DispId(4)]
	void RemoveStream([In] int StreamNum);
}
}
