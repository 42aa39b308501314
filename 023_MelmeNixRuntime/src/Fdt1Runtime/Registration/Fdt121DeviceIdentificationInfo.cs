/*
 * Holds one queued device identification: its device type row, DTM category, protocol id, sub
 * device type and raw reader XML. RetrieveDeviceIdentificationInfo creates it and
 * BuildDeviceIdentification consumes it, and the private setters mean the values are set only by
 * the constructor.
 */
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    class Fdt121DeviceIdentificationInfo
    {
        public Fdt121DeviceIdentificationInfo(DTMCatalogDataset.DeviceTypeRow deviceTypeRow, DtmCategory dtmType, string protocolId, string subDeviceType, string deviceIdentificationInformationXml)
        {
            DeviceTypeRow = deviceTypeRow;
            DtmType = dtmType;
            ProtocolId = protocolId;
            SubDeviceType = subDeviceType;
            DeviceIdentificationInformationXml = deviceIdentificationInformationXml;
        }

        public DTMCatalogDataset.DeviceTypeRow DeviceTypeRow { get; private set; }

        public DtmCategory DtmType { get; private set; }

        public string ProtocolId { get; private set; }

        public string SubDeviceType { get; private set; }

        public string DeviceIdentificationInformationXml { get; private set; }
    }
}
