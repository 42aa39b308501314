namespace MelmeNix.Runtime
{
    /// <summary>
    /// Identification information of a device found during a hardware scan.
    /// </summary>
    public interface IScanIdentificationInfo : IGeneralDeviceIdentificationInfo
    {
        /// <summary>
        /// Scan data of one device: the raw XML, bus address, configured state and communication
        /// error.
        /// </summary>
        string XmlScanIdentInfo { get; set; }
        string BusAddress { get; set; }
        configuredStateEnum ConfiguredState { get; set; }
        /// <summary>
        /// Read only; it is set by the scan and not by the caller.
        /// </summary>
        CommunicationError ComError { get; }
    }
}
