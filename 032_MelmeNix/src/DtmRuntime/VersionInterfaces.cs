using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    /// <summary>The FDT 2 runtime's factory as the core uses it.</summary>
    public interface IDtmRuntimeFactoryFdt2
    {
    }

    /// <summary>The FDT 3 runtime's factory as the core uses it.</summary>
    public interface IDtmRuntimeFactoryFdt3
    {
    }

    /// <summary>A DTM list item of an FDT 1.2 DTM.</summary>
    public interface IDtmRuntimeListItemFdt1 : IDtmRuntimeListItem
    {
    }

    /// <summary>A DTM list item of an FDT 2 DTM.</summary>
    public interface IDtmRuntimeListItemFdt2 : IDtmRuntimeListItem
    {
    }

    /// <summary>A DTM list item of an FDT 3 DTM.</summary>
    public interface IDtmRuntimeListItemFdt3 : IDtmRuntimeListItem
    {
    }

    /// <summary>The DTM catalog's members for the FDT 2 runtime.</summary>
    public interface IDtmCatalogFdt2
    {
        IDeviceTypeInfoEntry DeviceTypeQuery(Fdt.Dtm.DeviceIdentInfo deviceInfo);

        Fdt.Dtm.DeviceIdentInfo[] DeviceIdentInfoByProtocolQuery(Guid protocolId, BusProtocol protocol);

        MatchingDeviceResult[] DeviceTypesMatchingDeviceScanInfoQuery(Fdt.Dtm.DeviceScanInfo scanInfo);

        void Load();
    }

    /// <summary>The DTM catalog's members for the FDT 3 runtime.</summary>
    public interface IDtmCatalogFdt3
    {
        IDeviceTypeInfoEntry DeviceTypeQuery(Fdt.Dtm.DeviceIdentInfo deviceInfo);

        Fdt.Dtm.DeviceIdentInfo[] DeviceIdentInfoByProtocolQuery(Guid protocolId, BusProtocol protocol);

        MatchingDeviceResult[] DeviceTypesMatchingDeviceScanInfoQuery(Fdt.Dtm.DeviceScanInfo scanInfo);

        void Load();
    }

    /// <summary>The catalog data's members for the FDT 2 runtime.</summary>
    public interface IDtmCatalogDataFdt2
    {
        IUiManifestEntryFdt2[] CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] uiManifestRows);
    }

    /// <summary>The catalog data's members for the FDT 3 runtime.</summary>
    public interface IDtmCatalogDataFdt3
    {
        IUiManifestEntryFdt3[] CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] uiManifestRows);
    }
}
