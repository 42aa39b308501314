namespace MelmeNix.Runtime
{
    /// <summary>
    /// Interface representing structure DtmScanIdent.
    /// </summary>
    public interface IDTMScanIdent:
        IDTMDeviceTypeIdent
    {
        /// <summary>
        /// Provides string form of specification version.
        /// </summary>
        SubVersion SpecificationVersion { get;set; }

        /// <summary>
        /// Retrieves or sets path to the DTM in DTM catalog.
        /// </summary>
        string DtmUri { get; set; }

        /// <summary>
        /// Retrieves or sets reference to the DEVICETYPE identifier(s) of an device DTM.
        /// Multiple entries are used to define "is" or "compatible" - relationship
        /// e.g. in order to support an emulation of another device.
        /// </summary>
        string More { get; set; }
    }
}
