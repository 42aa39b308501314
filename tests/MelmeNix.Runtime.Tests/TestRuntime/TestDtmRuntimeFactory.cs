using System;
using System.Collections.Generic;
using System.Linq;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.Tests.TestRuntime
{
    /// <summary>
    /// A small FDT version runtime for the tests, plugged into version slot 3 through the setting
    /// DtmRuntimeFactoryFdt3 ("type, assembly"). It "installs" <see cref="TestDeviceTypes"/> into the catalog and
    /// makes DTM list items, containers and channels for them; nothing runs a real DTM.
    /// </summary>
    public sealed class TestDtmRuntimeFactory : IDtmRuntimeFactory, IDtmRuntimeFactoryFrameScope
    {
        public const string SettingValue = "MelmeNix.Runtime.Tests.TestRuntime.TestDtmRuntimeFactory, MelmeNix.Runtime.Tests";

        public int SupportedFdtVersion => 3;

        public void RegisterDtmRuntimeTypes(IBaseAspects baseAspects)
        {
        }

        public IDtmRuntimeCatalog CreateRuntimeCatalog(IBaseAspects baseAspects, IDTMCatalog dtmCatalog, DTMCatalogDataset dataset)
        {
            return new TestRuntimeCatalog();
        }

        public ICatalogVerifier CreateCatalogVerifier(IBaseAspects baseAspects)
        {
            return new TestRuntimeCatalog();
        }

        public IDtmRuntimeFactoryFrameScope CreateFrameScopeFactory(IBaseAspects baseAspects, IDtmRuntimeFrame runtimeFrame)
        {
            return this;
        }

        public IDtmRuntimeFactoryProjectScope CreateProjectScopeFactory(IBaseAspects baseAspects, IDtmRuntimeProject runtimeProject)
        {
            return new TestProjectScope(baseAspects, runtimeProject);
        }

        public string BuildDeviceTypeIdentifier(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            return GuidConverter.GuidToString(deviceTypeInfoEntry.Id);
        }

        public ITypeInfoProvider CreateTypeInfoProvider(IDeviceTypeInfoEntry deviceTypeInfoEntry)
        {
            var type = TestDeviceTypes.Find(deviceTypeInfoEntry.Id);
            return type == null ? null : new TestTypeInfoProvider(type);
        }

        public ITypeInfoProvider DeserializeTypeInfoProvider(byte[] data, int fdtMajorVersion)
        {
            return TestTypeInfoProvider.Deserialize(data);
        }

        public IDeviceIdentificationEntry CreateDeviceIdentificationEntry(IDtmCatalogData dtmCatalogData, DTMCatalogDataset.DeviceIdentificationRow deviceIdentificationRow)
        {
            return new TestIdentificationEntry(dtmCatalogData, deviceIdentificationRow);
        }
    }

    /// <summary>The test runtime's part of the DTM catalog: builds the rows of the test device types.</summary>
    internal sealed class TestRuntimeCatalog : IDtmRuntimeCatalog, ICatalogVerifier
    {
        public ICatalogBuilder CreateCatalogBuilder(IBaseAspects baseAspects)
        {
            return new TestCatalogBuilder(baseAspects);
        }

        public bool IsDtmChanged(DTMCatalogDataset catalogDataset)
        {
            return catalogDataset.DeviceType.Count != TestDeviceTypes.All.Count;
        }
    }

    internal sealed class TestCatalogBuilder : ICatalogBuilder
    {
        private readonly IBaseAspects aspects;

        public TestCatalogBuilder(IBaseAspects aspects)
        {
            this.aspects = aspects;
        }

        public event DTMCatalogFoundDtmLoadedEventHandler FoundDtmLoaded;

        public event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;

        public event DTMCatalogFoundDtmEventHandler FoundDtm;

        public event EventHandler<BuildProgressEventArgs> BuildProgress;

        public event DTMErrorEventHandler DtmError;

        public Dictionary<int, DTMCatalogDataset.DeviceTypeRow> AddedDeviceTypeRows { get; } = new Dictionary<int, DTMCatalogDataset.DeviceTypeRow>();

        public List<FoundDtmDeviceTypeInfo> FoundDtmDeviceTypes { get; } = new List<FoundDtmDeviceTypeInfo>();

        public List<string> Errors { get; } = new List<string>();

        public int InstalledDtmCount => 1;

        public bool IsCancelled { get; private set; }

        /// <summary>One DTM ("Test DTM", FDT 3.0) with the four device types and their protocols.</summary>
        public void BuildCatalog(ref int index, int totalDtmCount, DTMCatalogDataset catalogDataset)
        {
            var version = catalogDataset.FdtVersion.AddFdtVersionRow(3, 0, 0, 0);
            var vendor = catalogDataset.DTMVendor.FindByName("Test vendor") ?? catalogDataset.DTMVendor.AddDTMVendorRow("Test vendor");
            var deviceVendor = catalogDataset.DeviceVendor.FindByName("Test vendor") ?? catalogDataset.DeviceVendor.AddDeviceVendorRow("Test vendor");
            var dtm = catalogDataset.DTMInfo.AddDTMInfoRow("Test DTM", "1.0", "2020-01-01", vendor, string.Empty, string.Empty, string.Empty, version,
                "{5A4E0C11-0000-4000-8000-0000000000FF}", string.Empty, string.Empty, string.Empty);
            foreach (var protocol in new[] { TestDeviceTypes.TestBus, TestDeviceTypes.SubBus })
            {
                if (catalogDataset.Protocol.FindByProtocolID(protocol.ProtocolId) == null)
                {
                    catalogDataset.Protocol.AddProtocolRow(protocol.ProtocolId, protocol.Name);
                }
            }

            foreach (var type in TestDeviceTypes.All)
            {
                string category = type.Category.ToString();
                var dtmType = catalogDataset.DTMType.FindByType(category) ?? catalogDataset.DTMType.AddDTMTypeRow(category);
                var row = catalogDataset.DeviceType.AddDeviceTypeRow(type.Name, "1.0", "2020-01-01", deviceVendor, dtmType, type.Id, "1", string.Empty, string.Empty, null, dtm, string.Empty, string.Empty);
                foreach (var protocol in type.Supported)
                {
                    catalogDataset.SupportedProtocols.AddSupportedProtocolsRow(catalogDataset.Protocol.FindByProtocolID(protocol.ProtocolId), row);
                }

                foreach (var protocol in type.Required)
                {
                    catalogDataset.RequiredProtocols.AddRequiredProtocolsRow(catalogDataset.Protocol.FindByProtocolID(protocol.ProtocolId), row);
                }

                if (type.IdentTypeId != null)
                {
                    // The identification is kept as "manufacturer/type/hardware/software" in the FDTXML column.
                    catalogDataset.DeviceIdentification.AddDeviceIdentificationRow(TestDeviceType.IdentManufacturer + "/" + type.IdentTypeId + "/1/1.0", "test", row, type.Required[0].ProtocolId, string.Empty);
                }

                AddedDeviceTypeRows[row.DeviceTypeID] = row;
                var entry = aspects.IocContainer.Resolve<IDtmCatalogData>(true).CreateDeviceTypeInfos(new[] { row }).Single();
                FoundDtmDeviceTypes.Add(new FoundDtmDeviceTypeInfo(row.DeviceTypeID, entry));
            }

            index++;
            FoundDtm?.Invoke(this, new FoundDtmEventArgs("Test DTM"));
        }

        public void Cancel()
        {
            IsCancelled = true;
        }

        public void Dispose()
        {
        }
    }

    /// <summary>The test runtime's project part: DTM list items, one container manager, channels.</summary>
    internal sealed class TestProjectScope : IDtmRuntimeFactoryProjectScope
    {
        private readonly IBaseAspects aspects;
        private readonly IDtmRuntimeProject project;
        private TestContainerManager containerManager;

        public TestProjectScope(IBaseAspects aspects, IDtmRuntimeProject project)
        {
            this.aspects = aspects;
            this.project = project;
        }

        public IDtmContainerManagerBase CreateDtmContainerManager(IEnvironment environment)
        {
            containerManager = new TestContainerManager(aspects, project);
            return containerManager;
        }

        public IDtmRuntimeListItem CreateDtmListItem(IDtmData dtmData, ITypeInfoProvider typeInfoProvider)
        {
            return new TestListItem(aspects, project.RuntimeDtmList, dtmData, typeInfoProvider);
        }

        public IDtmRuntimeListItem CreateDtmListItem(DtmNode dtmNode, IDtmData dtmData, ImportBehavior importBehavior)
        {
            throw new NotSupportedException("The test runtime does not import DTMs.");
        }

        public ITypeInfoProvider CreateTypeInfoProvider(DtmNode dtmNode, bool checkCatalog = true)
        {
            throw new NotSupportedException("The test runtime does not import DTMs.");
        }

        public Fdt.Dtm.TypeInfo GetActiveType(DtmNode dtmNode)
        {
            return null;
        }

        public ICommChannelContainer CreateCommChannelContainer(IDtmContainer dtmContainer, string channelId, Guid childDtmSystemTag)
        {
            return ((TestContainer)dtmContainer).GetChannel(channelId);
        }

        public ICommChannelContainer CreateCommChannelContainer(IEnvironmentCommChannels environmentCommChannels, string channelId, Guid childDtmSystemTag)
        {
            throw new NotSupportedException("The test runtime has no environment channels.");
        }

        public CommChannelInfo GetEnvironmentCommChannelInfo(IEnvironmentCommChannels environmentCommChannels, string channelId)
        {
            return null;
        }
    }
}
