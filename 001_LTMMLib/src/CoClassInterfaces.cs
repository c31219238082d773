namespace LTMMLib
{
    // A coclass interface takes the Guid of its default interface. A type whose GUID is not known
    // is declared without ComImport, so it carries no GUID at all.

    #region Interfaces without a known GUID

    public interface IltmmConvert1
    {
    }

    public interface IltmmConvertCtrl9 : IltmmConvertCtrl8
    {
    }

    /// <summary>
    /// Gets and sets the COM object that a coclass wraps.
    /// </summary>
    public interface IltmmObjectWrapper
    {
        [return: MarshalAs(UnmanagedType.IUnknown)]
        object GetWrappedObject();

        void SetWrappedObject([In(), MarshalAs(UnmanagedType.IUnknown)] object pObject);
    }

    public interface IltmmRenderer
    {
    }

    public interface IltmmTargetDevice
    {
    }

    public interface IltmmTargetFormat1
    {
    }

    public interface ltmmMediaSample
    {
    }

    public interface ltmmMediaType
    {
    }

    public interface ltmmProcessor
    {
    }

    public interface ltmmVideoFormat
    {
    }

    #endregion

    #region Coclass interfaces whose default interface has no known GUID

    /// <summary>
    /// Exposed by ltmmRendererClass. Without a GUID it is not ComImport, and CoClass would have no
    /// effect on it, so it is not set.
    /// </summary>
    public interface ltmmRenderer : IltmmRenderer
    {
    }

    /// <summary>
    /// Exposed by ltmmTargetDeviceClass; not ComImport for the same reason as ltmmRenderer.
    /// </summary>
    public interface ltmmTargetDevice : IltmmTargetDevice
    {
    }

    #endregion

    #region Coclass interfaces

    [ComImport(), Guid("00150B2E-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmRenderersClass))]
    public interface ltmmRenderers : IltmmRenderers
    {
    }

    [ComImport(), Guid("00150B0D-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmSampleSourceClass))]
    public interface ltmmSampleSource : IltmmSampleSource
    {
    }

    [ComImport(), Guid("00150B0E-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmSampleTargetClass))]
    public interface ltmmSampleTarget : IltmmSampleTarget
    {
    }

    [ComImport(), Guid("00150B5A-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmStreamMonikerClass))]
    public interface ltmmStreamMoniker : IltmmStreamMoniker
    {
    }

    [ComImport(), Guid("00150BA2-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmSupportManagerClass))]
    public interface ltmmSupportManager : IltmmSupportManager
    {
    }

    [ComImport(), Guid("00150B58-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmTVTunerClass))]
    public interface ltmmTVTuner : IltmmTVTuner
    {
    }

    [ComImport(), Guid("00150B46-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmTargetDevicesClass))]
    public interface ltmmTargetDevices : IltmmTargetDevices
    {
    }

    [ComImport(), Guid("00150B9B-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmTargetFormatClass))]
    public interface ltmmTargetFormat : IltmmTargetFormat
    {
    }

    [ComImport(), Guid("00150B9C-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmTargetFormatsClass))]
    public interface ltmmTargetFormats : IltmmTargetFormats
    {
    }

    [ComImport(), Guid("00150B3E-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmVCRControlClass))]
    public interface ltmmVCRControl : IltmmVCRControl
    {
    }

    [ComImport(), Guid("00150B8A-B1BA-11CE-ABC6-F5B2E79D9E3F"), CoClass(typeof(ltmmVideoFormatsClass))]
    public interface ltmmVideoFormats : IltmmVideoFormats
    {
    }

    #endregion
}
