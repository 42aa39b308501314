using System;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime
{
    /// <summary>The FDT 2 runtime's factory as the core uses it.</summary>
    public interface IDtmRuntimeFactoryFdt2
    {
        /// <summary>The UI manifest entries of a DTM's catalog rows.</summary>
        IUiManifestEntryFdt2[] CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] rows);

        /// <summary>The type info provider of an FDT 2 type information (also: of older project data), merged with the provider it replaces.</summary>
        ITypeInfoProviderFdt2 CreateTypeInfoProvider(Fdt.Dtm.TypeInfo fdt2TypeInfo, ITypeInfoProviderFdt2 oldProvider = null);

        /// <summary>The FDT 2 frame's proxy of a DTM of the container, for the DTM with the given system tag (the FDT1-from-2 interop uses it).</summary>
        Fdt.Frame.IDtmProxy CreateDtmProxy(IDtmContainer dtmContainer, Guid ownerSystemTag);
    }

    /// <summary>The FDT 3 runtime's factory as the core uses it.</summary>
    public interface IDtmRuntimeFactoryFdt3
    {
        /// <summary>The UI manifest entries of a DTM's catalog rows.</summary>
        IUiManifestEntryFdt3[] CreateUiManifestInfos(DTMCatalogDataset.UiManifestRow[] rows);

        /// <summary>The type info provider of an FDT 3 type information, merged with the provider it replaces.</summary>
        ITypeInfoProviderFdt3 CreateTypeInfoProvider(Fdt.Dtm.TypeInfo fdt3TypeInfo, ITypeInfoProviderFdt3 oldProvider = null);
    }

    /// <summary>A DTM list item of an FDT 1.2 DTM.</summary>
    public interface IDtmRuntimeListItemFdt1 : IDtmRuntimeListItem
    {
        /// <summary>Reads the tag from the DTM into the list item.</summary>
        void RequestTagFromDtm();

        /// <summary>Reads the bus address from the DTM into the list item.</summary>
        void RequestBusAddressFromDtm();

        /// <summary>The COM ProgId of the FDT 1.2 DTM.</summary>
        string DtmProgId { get; }
    }

    /// <summary>A DTM list item of an FDT 2 DTM.</summary>
    public interface IDtmRuntimeListItemFdt2 : IDtmRuntimeListItem
    {
        ITypeInfoProviderFdt2 TypeInfoProviderFdt2 { get; }

        Fdt.Dtm.Network.AddressInfo[] AddressInfos { get; }
    }

    /// <summary>A DTM list item of an FDT 3 DTM.</summary>
    public interface IDtmRuntimeListItemFdt3 : IDtmRuntimeListItem
    {
        ITypeInfoProviderFdt3 TypeInfoProviderFdt3 { get; }

        Fdt.Dtm.Network.AddressInfo[] AddressInfos { get; }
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

namespace MelmeNix.DtmRuntime
{
    /// <summary>The FDT 1.2 runtime's DTM container manager as the core uses it.</summary>
    public interface IDtmContainerManagerFdt1 : IDtmContainerManagerBase
    {
        /// <summary>Delays the collection of unused DTMs (a topology change is running).</summary>
        void PostponeDtmCollection();

        MelmeNix.Runtime.Callbacks.IEnvironment Environment { get; }

        IDtmRuntimeProject FrameProject { get; }

        bool IsDtmActive(Guid dtmSystemTag);

        FuncResult<TResult> LoadDtmAndExecute<TResult>(Guid dtmSystemTag, Func<IDtmContainerFdt1, TResult> function);

        IDTMListItem GetDtmListItem(Guid dtmSystemTag);

        void OnDtmContainerDisposed(IDtmContainerFdt1 container);
    }

    /// <summary>An FDT 1.2 DTM container as the core uses it: saving of its data can be delayed.</summary>
    public interface IDtmContainerFdt1 : IDtmContainer
    {
        Guid StartDelaySaveRequests(object sender, string type = null);

        void StopDelaySaveRequests(Guid requestId);

        /// <summary>The FDT 1.2 DTM object (COM) the container holds.</summary>
        Ralronex.Fdt100.IDtm Fdt12XDtmObject { get; }

        bool SaveRequest(string systemTag);

        /// <summary>The step the container's DTM state machine stands at.</summary>
        MelmeNix.Runtime.DTMStateMachineEnum DtmState { get; }

        /// <summary>The DTM state as reported to the frame.</summary>
        MelmeNix.Runtime.DTMStateEnum ExternalDtmState { get; }

        string GetDtmTag();

        void SetDtmTag(string tag, bool claimExclusiveDeviceUsage);

        MelmeNix.Runtime.BusAddress[] GetBusAddress(bool fromDtm, bool onlyActive);

        void SaveDtm();

        /// <summary>The DTM's parameter XML (FDT 1.2 DtmParameterSchema).</summary>
        string DtmParameterXml { get; set; }

        /// <summary>Validates an FDT 1.2 XML document (schema validation where it is on) and loads it.</summary>
        System.Xml.XmlDocument ValidateXmlData(string xmlData, out System.Xml.XmlNamespaceManager namespaceManager);

        /// <summary>Opens the user interface (ActiveX) of a channel function.</summary>
        void StartChannelActiveX(string functionId, System.Xml.XmlElement functionElement, Ralronex.Fdt100.IFdtChannel channel, bool showModal, bool hasTagValue, string guiTag);

        void CloseAllOpenedUserInterfaces(bool forced);
    }

    /// <summary>The FDT 1.2 runtime's factory as the core uses it.</summary>
    public interface IDtmRuntimeFactoryFdt1 : IRuntimeFactoryFdt1
    {
        /// <summary>The XML in the form that does not depend on the DTM (for comparing).</summary>
        string GetNeutralFormOfXml(string xml);

        /// <summary>The type info provider of an FDT 1.2 device type (also: of older project data).</summary>
        ITypeInfoProviderFdt1 CreateTypeInfoProvider(Fdt.Dtm.DtmCategory dtmType, string progId, string xmlDeviceTypeInfo, FDTVersion fdtVersion);
    }
}
