namespace LTMMLib
{
	using System.Runtime.InteropServices;
	using System.Runtime.CompilerServices;
	using System;
	
	/// <summary>
	///The ltmmRendererClass coclass exposes the following interfaces:
	///	ltmmRenderer
	/// </summary>
	[Guid("00150B2F-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmRendererClass : IltmmRenderer, ltmmRenderer, IltmmObjectWrapper
	{
		/// <summary>
		/// The result is marshaled as a bare IUnknown, so it arrives as a plain object. Casting it
		/// to a COM interface makes the runtime call QueryInterface, and the cast throws
		/// InvalidCastException if that interface is not supported.
		/// </summary>
		[return : MarshalAs(UnmanagedType.IUnknown)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetWrappedObject();
		/// <summary>
		/// Accepts any object as IUnknown. A managed object passed here reaches the COM side
		/// through a COM-callable wrapper.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
	}
	
	/// <summary>
	///The ltmmRenderersClass coclass exposes the following interfaces:
	///	ltmmRenderers
	/// </summary>
	[Guid("00150B30-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmRenderersClass : IltmmRenderers, ltmmRenderers
	{
		/// <summary>
		/// DispId numbers must match the type library, because late-bound IDispatch callers invoke
		/// members by these numbers. Changing one redirects or breaks those calls.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmRenderer Item([In()] int Index);
		/// <summary>
		/// Name is marshaled as a BSTR, and a null string crosses as a null BSTR. The position
		/// comes back as a plain int, the same type that Item takes for Index.
		/// </summary>
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Find([In(), MarshalAs(UnmanagedType.BStr)] string Name);
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
	}
	
	/// <summary>
	///The ltmmSampleSourceClass coclass exposes the following interfaces:
	///	ltmmSampleSource
	/// </summary>
	[Guid("00150B29-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class ltmmSampleSourceClass : IltmmSampleSource, ltmmSampleSource, IltmmObjectWrapper
	{
		/// <summary>
		/// GetMediaType and SetMediaType exchange the same ltmmMediaType interface type, so a value
		/// read here can be handed back unchanged.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmMediaType GetMediaType();
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetMediaType([In(), MarshalAs(UnmanagedType.Interface)] ltmmMediaType MediaType);
		/// <summary>
		/// GetSampleBuffer and DeliverSample both take an int TimeOut and use the same
		/// ltmmMediaSample interface type. A buffer obtained here can therefore be passed straight
		/// to DeliverSample.
		/// </summary>
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmMediaSample GetSampleBuffer([In()] int TimeOut);
		/// <summary>
		/// MediaSample has no In attribute, but an interface passed by value still travels inward
		/// only: the COM side cannot replace the caller's reference.
		/// </summary>
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void DeliverSample([In()] int TimeOut, [MarshalAs(UnmanagedType.Interface)] ltmmMediaSample MediaSample);
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void DeliverEndOfStream([In()] int TimeOut);
		/// <summary>
		/// Same IUnknown marshaling as the wrapped-object pair on ltmmRendererClass, so the same
		/// cast rules apply to the result.
		/// </summary>
		[return : MarshalAs(UnmanagedType.IUnknown)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetWrappedObject();
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
	}
	
	/// <summary>
	///The ltmmSampleTargetClass coclass exposes the following interfaces:
	///	ltmmSampleTarget
	/// </summary>
	[Guid("00150B2A-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class ltmmSampleTargetClass : IltmmSampleTarget, ltmmSampleTarget, IltmmObjectWrapper
	{
		/// <summary>
		/// SetAcceptedMediaType and GetAcceptedMediaType form a setter/getter pair over one
		/// ltmmMediaType. GetConnectedMediaType is a separate read and has no setter in this class.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetAcceptedMediaType([In(), MarshalAs(UnmanagedType.Interface)] ltmmMediaType pMediaType);
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmMediaType GetAcceptedMediaType();
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmMediaType GetConnectedMediaType();
		/// <summary>
		/// lTimeout is a plain int, the same parameter shape as the TimeOut arguments on
		/// ltmmSampleSourceClass.
		/// </summary>
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmMediaSample GetSample([In()] int lTimeout);
		[return : MarshalAs(UnmanagedType.IUnknown)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetWrappedObject();
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
	}
	
	/// <summary>
	/// Values run from 0 to 7 with no gaps and are not bit flags. Combining them with | gives a
	/// different member, not a union: ltmmTwips | ltmmPoints is 1 | 2 = 3, which reads as
	/// ltmmPixels.
	/// </summary>
	public enum ltmmScaleMode : int
	{
		ltmmUser = 0,
		ltmmTwips = 1,
		ltmmPoints = 2,
		ltmmPixels = 3,
		ltmmCharacters = 4,
		ltmmInches = 5,
		ltmmMillimeters = 6,
		ltmmCentimeters = 7,
	}
	
	/// <summary>
	/// Sequential values from 0 to 5 that are not bit flags, so exactly one member is meant at a
	/// time.
	/// </summary>
	public enum ltmmSizeMode : int
	{
		ltmmFit = 0,
		ltmmStretch = 1,
		ltmmNormal = 2,
		ltmmThreeQuarter = 3,
		ltmmHalf = 4,
		ltmmDouble = 5,
	}
	
	/// <summary>
	///The ltmmStreamMonikerClass coclass exposes the following interfaces:
	///	ltmmStreamMoniker
	/// </summary>
	[Guid("00150B59-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class ltmmStreamMonikerClass : IltmmStreamMoniker, ltmmStreamMoniker
	{
		/// <summary>
		/// SetStream stores an IStream interface pointer. GetStream returns it through an out
		/// parameter rather than a return value, so callers write GetStream(out s).
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetStream([In(), MarshalAs(UnmanagedType.Interface)] IStream pStream);
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void GetStream([MarshalAs(UnmanagedType.Interface)] out IStream ppStream);
	}
	
	/// <summary>
	/// Every member is negative and consecutive, from -9 to -1. As a result,
	/// default(ltmmStillQuality), which is 0, matches no named member and prints as "0".
	/// </summary>
	public enum ltmmStillQuality : int
	{
		ltmmStillQuality_MC = -9,
		ltmmStillQuality_MCQ = -8,
		ltmmStillQuality_SQT = -7,
		ltmmStillQuality_SQS = -6,
		ltmmStillQuality_QS = -5,
		ltmmStillQuality_QMS = -4,
		ltmmStillQuality_QFS = -3,
		ltmmStillQuality_PQ2 = -2,
		ltmmStillQuality_PQ1 = -1,
	}
	
	/// <summary>
	///The ltmmSupportManagerClass coclass exposes the following interfaces:
	///	ltmmSupportManager
	/// </summary>
	[Guid("00150BA1-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport()]
	public class ltmmSupportManagerClass : IltmmSupportManager, ltmmSupportManager
	{
		/// <summary>
		/// Support is a plain int and the result is a bool. UnlockSupport below takes the same int
		/// together with a Key that is marshaled as a BSTR.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool IsSupportLocked([In()] int Support);
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void UnlockSupport([In()] int Support, [In(), MarshalAs(UnmanagedType.BStr)] string Key);
	}
	
	/// <summary>
	///The ltmmTVTunerClass coclass exposes the following interfaces:
	///	ltmmTVTuner
	/// </summary>
	[Guid("00150B57-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmTVTunerClass : IltmmTVTuner, ltmmTVTuner, IltmmObjectWrapper
	{
		/// <summary>
		/// VideoSubChannel and AudioSubChannel are plain ints. The negative ltmmTunerSubChannel
		/// values can be passed to them only through a cast.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetChannel([In()] int Channel, [In()] int VideoSubChannel, [In()] int AudioSubChannel);
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Logon([In()] int hCurrentUser);
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Logout();
		/// <summary>
		/// AutoTune takes a channel and returns an int. StoreAutoTune takes no arguments, so
		/// anything it acts on has to be held by the COM object between calls.
		/// </summary>
		[DispId(16)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int AutoTune([In()] int Channel);
		[DispId(17)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void StoreAutoTune();
		/// <summary>
		/// SetInputType and GetInputType are addressed by the same int Index. InputType is a plain
		/// int, so ltmmTunerInputType values are cast when passed in and when read back.
		/// </summary>
		[DispId(19)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetInputType([In()] int Index, [In()] int InputType);
		[DispId(20)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int GetInputType([In()] int Index);
		[return : MarshalAs(UnmanagedType.IUnknown)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetWrappedObject();
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
	}
	
	/// <summary>
	///The ltmmTargetDeviceClass coclass exposes the following interfaces:
	///	ltmmTargetDevice
	/// </summary>
	[Guid("00150B47-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmTargetDeviceClass : IltmmTargetDevice, ltmmTargetDevice, IltmmObjectWrapper
	{
		/// <summary>
		/// This class declares only the wrapped-object pair; everything else is reached through the
		/// interfaces it lists.
		/// </summary>
		[return : MarshalAs(UnmanagedType.IUnknown)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetWrappedObject();
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
	}
	
	/// <summary>
	///The ltmmTargetDevicesClass coclass exposes the following interfaces:
	///	ltmmTargetDevices
	/// </summary>
	[Guid("00150B48-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmTargetDevicesClass : IltmmTargetDevices, ltmmTargetDevices
	{
		/// <summary>
		/// Same collection shape as ltmmRenderersClass: Item and Find use an int position, and
		/// DispIds 2, 5 and 6 must stay aligned with the type library.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmTargetDevice Item([In()] int Index);
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Find([In(), MarshalAs(UnmanagedType.BStr)] string Name);
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Refresh();
	}
	
	/// <summary>
	///The ltmmTargetFormatClass coclass exposes the following interfaces:
	///	ltmmTargetFormat
	/// </summary>
	[Guid("00150B41-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmTargetFormatClass : IltmmTargetFormat, ltmmTargetFormat
	{
		/// <summary>
		/// Returns a plain int. To compare it with ltmmTargetFormat_Compressor (0, 1 or 2), cast
		/// one side, for example result ==
		/// (int)ltmmTargetFormat_Compressor.ltmmTargetFormat_Compressor_Valid.
		/// </summary>
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int IsValidCompressor([In(), MarshalAs(UnmanagedType.BStr)] string Name);
		/// <summary>
		/// GetCacheObject and GetCacheObjectDispatch take the same ObjType and differ only in
		/// marshaling. The IDispatch result can be used late-bound, for example through C# dynamic,
		/// while the IUnknown result needs a cast to a specific interface.
		/// </summary>
		[DispId(15)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.IUnknown)]
		public virtual extern object GetCacheObject([In()] int ObjType);
		[DispId(16)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.IDispatch)]
		public virtual extern object GetCacheObjectDispatch([In()] int ObjType);
		/// <summary>
		/// HasCacheDialog and ShowCacheDialog take the same int Dialog. ShowCacheDialog also
		/// receives the window handle as an int.
		/// </summary>
		[DispId(17)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern bool HasCacheDialog([In()] int Dialog);
		[DispId(18)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void ShowCacheDialog([In()] int Dialog, [In()] int hWnd);
	}
	
	/// <summary>
	/// Three consecutive values, 0 to 2, that can be compared with the int returned by
	/// IsValidCompressor.
	/// </summary>
	public enum ltmmTargetFormat_Compressor : int
	{
		ltmmTargetFormat_Compressor_Invalid = 0,
		ltmmTargetFormat_Compressor_Indeterminate = 1,
		ltmmTargetFormat_Compressor_Valid = 2,
	}
	
	/// <summary>
	/// Has the same names and numbers as ltmmTargetFormat_Object, for example Sink is 1 in both. A
	/// value of one enum therefore converts to the other by casting through int without any
	/// remapping.
	/// </summary>
	public enum ltmmTargetFormat_Dlg : int
	{
		ltmmTargetFormat_Dlg_Mux = 0,
		ltmmTargetFormat_Dlg_Sink = 1,
		ltmmTargetFormat_Dlg_VideoCompressor = 2,
		ltmmTargetFormat_Dlg_AudioCompressor = 3,
		ltmmTargetFormat_Dlg_AVMux = 4,
	}
	
	public enum ltmmTargetFormat_Object : int
	{
		ltmmTargetFormat_Object_Mux = 0,
		ltmmTargetFormat_Object_Sink = 1,
		ltmmTargetFormat_Object_VideoCompressor = 2,
		ltmmTargetFormat_Object_AudioCompressor = 3,
		ltmmTargetFormat_Object_AVMux = 4,
	}
	
	/// <summary>
	/// Each member is a separate bit, so values combine with |. For example, Audio | Video is 1 | 2
	/// = 3. The enum has no Flags attribute, so ToString on 3 returns "3" rather than member names.
	/// </summary>
	public enum ltmmTargetFormat_Stream : int
	{
		ltmmTargetFormat_Stream_Audio = 1,
		ltmmTargetFormat_Stream_Video = 2,
		ltmmTargetFormat_Stream_CC = 4,
		ltmmTargetFormat_Stream_Midi = 8,
		ltmmTargetFormat_Stream_Other = 16,
	}
	
	/// <summary>
	///The ltmmTargetFormatsClass coclass exposes the following interfaces:
	///	ltmmTargetFormats
	/// </summary>
	[Guid("00150B42-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmTargetFormatsClass : IltmmTargetFormats, ltmmTargetFormats
	{
		/// <summary>
		/// Item, Find and the mutators below all identify entries by an int Index. Add also takes a
		/// BSTR Name, which positions the new entry by the Index it is given.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmTargetFormat Item([In()] int Index);
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Find([In(), MarshalAs(UnmanagedType.BStr)] string Name);
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Remove([In()] int Index);
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Add([In(), MarshalAs(UnmanagedType.BStr)] string Name, [In()] int Index);
		[DispId(8)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void RemoveAll();
	}
	
	/// <summary>
	/// Two values, 0 and 1, passed to SetInputType through a cast.
	/// </summary>
	public enum ltmmTunerInputType : int
	{
		ltmmTunerInputCable = 0,
		ltmmTunerInputAntenna = 1,
	}
	
	/// <summary>
	/// Apart from DEFAULT, each value is a single bit, so TV | FM_RADIO gives 3. DEFAULT cannot be
	/// tested with &amp;, because mode &amp; 0 is always 0; compare it with == instead.
	/// </summary>
	public enum ltmmTunerModeType : int
	{
		ltmmTUNER_MODE_DEFAULT = 0,
		ltmmTUNER_MODE_TV = 1,
		ltmmTUNER_MODE_FM_RADIO = 2,
		ltmmTUNER_MODE_AM_RADIO = 4,
		ltmmTUNER_MODE_DSS = 8,
	}
	
	/// <summary>
	/// Three consecutive values from -1 to 1. The -1 case sits apart from the 0 and 1 cases, so a
	/// test such as value &gt; 0 treats -1 the same as 0.
	/// </summary>
	public enum ltmmTunerSignalStrength : int
	{
		ltmmTUNER_HASNOSIGNALSTRENGTH = -1,
		ltmmTUNER_NOSIGNAL = 0,
		ltmmTUNER_SIGNALPRESENT = 1,
	}
	
	/// <summary>
	/// Both members are negative, which keeps them apart from zero and positive sub-channel numbers
	/// passed as plain ints to SetChannel.
	/// </summary>
	public enum ltmmTunerSubChannel : int
	{
		ltmmTUNER_SUBCHAN_NO_TUNE = -2,
		ltmmTUNER_SUBCHAN_DEFAULT = -1,
	}
	
	/// <summary>
	/// There are 25 members, each one bit from bit 0 to bit 24. Bit 24 (16777216) is the highest,
	/// so any combination fits in int without touching the sign bit. Example: Stop | Resume is 8 +
	/// 65536 = 65544. Test a bit with (value &amp; (int)flag) != 0.
	/// </summary>
	public enum ltmmVALID_UOP_FLAG : int
	{
		ltmmUOP_FLAG_Play_Title_Or_AtTime = 1,
		ltmmUOP_FLAG_Play_Chapter = 2,
		ltmmUOP_FLAG_Play_Title = 4,
		ltmmUOP_FLAG_Stop = 8,
		ltmmUOP_FLAG_ReturnFromSubMenu = 16,
		ltmmUOP_FLAG_Play_Chapter_Or_AtTime = 32,
		ltmmUOP_FLAG_PlayPrev_Or_Replay_Chapter = 64,
		ltmmUOP_FLAG_PlayNext_Chapter = 128,
		ltmmUOP_FLAG_Play_Forwards = 256,
		ltmmUOP_FLAG_Play_Backwards = 512,
		ltmmUOP_FLAG_ShowMenu_Title = 1024,
		ltmmUOP_FLAG_ShowMenu_Root = 2048,
		ltmmUOP_FLAG_ShowMenu_SubPic = 4096,
		ltmmUOP_FLAG_ShowMenu_Audio = 8192,
		ltmmUOP_FLAG_ShowMenu_Angle = 16384,
		ltmmUOP_FLAG_ShowMenu_Chapter = 32768,
		ltmmUOP_FLAG_Resume = 65536,
		ltmmUOP_FLAG_Select_Or_Activate_Button = 131072,
		ltmmUOP_FLAG_Still_Off = 262144,
		ltmmUOP_FLAG_Pause_On = 524288,
		ltmmUOP_FLAG_Select_Audio_Stream = 1048576,
		ltmmUOP_FLAG_Select_SubPic_Stream = 2097152,
		ltmmUOP_FLAG_Select_Angle = 4194304,
		ltmmUOP_FLAG_Select_Karaoke_Audio_Presentation_Mode = 8388608,
		ltmmUOP_FLAG_Select_Video_Mode_Preference = 16777216,
	}
	
	/// <summary>
	///The ltmmVCRControlClass coclass exposes the following interfaces:
	///	ltmmVCRControl
	/// </summary>
	[Guid("00150B3D-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmVCRControlClass : IltmmVCRControl, ltmmVCRControl, IltmmObjectWrapper
	{
		/// <summary>
		/// The DispIds 1 to 13 on the transport commands equal the ltmmVCRControl_Mode values of
		/// the same name: Play is 1 in both, and SlowestReverse is 13 in both.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Play();
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Stop();
		[DispId(3)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Pause();
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FastForward();
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Rewind();
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void Record();
		[DispId(7)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void PauseRecording();
		[DispId(8)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void StepForward();
		[DispId(9)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void StepBackward();
		[DispId(10)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FastestForward();
		[DispId(11)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SlowestForward();
		[DispId(12)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void FastestReverse();
		[DispId(13)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SlowestReverse();
		/// <summary>
		/// ReadTimecode returns an int, and SeekTimecode takes an int, so a value read here can be
		/// passed back unchanged to seek to that position.
		/// </summary>
		[DispId(14)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int ReadTimecode();
		[DispId(15)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SeekTimecode([In()] int Timecode);
		[return : MarshalAs(UnmanagedType.IUnknown)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern object GetWrappedObject();
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
	}
	
	/// <summary>
	/// Zero means NotPresent, so default(ltmmVCRControl_DeviceType) reads as no device rather than
	/// as Unknown.
	/// </summary>
	public enum ltmmVCRControl_DeviceType : int
	{
		ltmmVCRControl_DeviceType_NotPresent = 0,
		ltmmVCRControl_DeviceType_Unknown = 1,
		ltmmVCRControl_DeviceType_Camera = 2,
		ltmmVCRControl_DeviceType_DVHS = 3,
		ltmmVCRControl_DeviceType_VCR = 4,
	}
	
	/// <summary>
	/// As with the device type, zero means NotPresent and Unknown is 1.
	/// </summary>
	public enum ltmmVCRControl_MediaType : int
	{
		ltmmVCRControl_MediaType_NotPresent = 0,
		ltmmVCRControl_MediaType_Unknown = 1,
		ltmmVCRControl_MediaType_VHS = 2,
		ltmmVCRControl_MediaType_DVC = 3,
	}
	
	/// <summary>
	/// Values 1 to 13 line up with the DispIds of the matching commands on ltmmVCRControlClass.
	/// Unknown is 0 and has no command.
	/// </summary>
	public enum ltmmVCRControl_Mode : int
	{
		ltmmVCRControl_Mode_Unknown = 0,
		ltmmVCRControl_Mode_Play = 1,
		ltmmVCRControl_Mode_Stop = 2,
		ltmmVCRControl_Mode_Pause = 3,
		ltmmVCRControl_Mode_FastForward = 4,
		ltmmVCRControl_Mode_Rewind = 5,
		ltmmVCRControl_Mode_Record = 6,
		ltmmVCRControl_Mode_PauseRecording = 7,
		ltmmVCRControl_Mode_StepForward = 8,
		ltmmVCRControl_Mode_StepBackward = 9,
		ltmmVCRControl_Mode_FastestForward = 10,
		ltmmVCRControl_Mode_SlowestForward = 11,
		ltmmVCRControl_Mode_FastestReverse = 12,
		ltmmVCRControl_Mode_SlowestReverse = 13,
	}
	
	/// <summary>
	///The ltmmVideoFormatsClass coclass exposes the following interfaces:
	///	ltmmVideoFormats
	/// </summary>
	[Guid("00150B88-B1BA-11CE-ABC6-F5B2E79D9E3F")]
	[ClassInterface(ClassInterfaceType.None)]
	[ComImport()]
	public class ltmmVideoFormatsClass : IltmmVideoFormats, ltmmVideoFormats
	{
		/// <summary>
		/// Item takes a position. Find searches on three keys at once, the BSTR SubType plus an int
		/// Width and Height, and returns the position as an int.
		/// </summary>
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return : MarshalAs(UnmanagedType.Interface)]
		public virtual extern ltmmVideoFormat Item([In()] int Index);
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int Find([In(), MarshalAs(UnmanagedType.BStr)] string SubType, [In()] int Width, [In()] int Height);
	}
}
