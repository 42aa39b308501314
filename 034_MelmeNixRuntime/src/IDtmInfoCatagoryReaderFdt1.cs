using Fdt.Dtm;
using Ralronex.Fdt100;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Catalog entry for an older-generation DTM, adding its ProgId and raw device information XML.
    /// </summary>
    public interface IDtmInfoEntryFdt1 : IDtmInfoEntry
    {
        string ProgId { get; }
        string DtmInfoXml { get; }
    }

    /// <summary>
    /// Walks the registered DTMs: EnumRegisteredDtms first, then FirstDtmEntry, then NextDtmEntry
    /// for each further entry.
    /// </summary>
    public interface IDtmInfoReader
    {
        event DTMErrorEventHandler DtmError;
        int EnumRegisteredDtms();
        DtmEntry FirstDtmEntry();
        DtmEntry NextDtmEntry();
        /// <summary>
        /// Returns the information XML of the current entry, together with its category and the DTM
        /// object it came from.
        /// </summary>
        string GetDtmInformationXml(out DtmCategory type, out Ralronex.Fdt100.IDtm dtmObject);

        /// <summary>
        /// Obtains the communication protocol specific identification information from DTMs device type information.
        /// </summary>
        /// <param name="dtmDeviceTypeXml">DTM device type file as a building buildingWithFile.acf.xml</param>
        /// <param name="protocolId">Communication protocol identifier as a string representation of a GUID.</param>
        /// <param name="fdtVersion">Requested FDT interface version, if protocolId does not specify an FDT 1.2.x interface
        /// like e.g. IFdtCommunication2, this parameter will be ignored.</param>
        /// <param name="interfaceSupported">True, if the DTM supports the interface required by protocolId</param>
        /// <returns>XML scan result in DeviceType - ConnectionIdentification of the DTM. In case the communication protocol in
        /// the DTM does not support the required identification encapsulation, the raw scan result will be cut according to the
        /// requested communication protocol.</returns>
        string GetDeviceIdentification(string dtmDeviceTypeXml, string protocolId, FDTVersion fdtVersion, out bool interfaceSupported);
        /// <summary>
        /// Reports whether the current DTM offers the IDtmInformation2 interface.
        /// </summary>
        bool CheckForIDtmInformation2();
    }

    /// <summary>
    /// Adds notification when the catalog scan creates a DTM it found.
    /// </summary>
    public interface IDtmInfoReader2 : IDtmInfoReader
    {
        event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;
    }
}
