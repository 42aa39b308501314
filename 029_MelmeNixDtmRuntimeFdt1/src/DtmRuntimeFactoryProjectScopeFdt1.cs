using System;
using System.Globalization;
using System.Xml;
using Fdt.Dtm;
using Fdt.Frame.ImportExport;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Project-scoped factory for FDT 1.2 DTMs: creates the single container manager, list items, type info
    /// providers and communication channel containers for one frame project.
    /// </summary>
    internal class DtmRuntimeFactoryProjectScopeFdt1 : BaseAspectsFdt1, IDtmRuntimeFactoryProjectScope
    {
        private readonly IDtmRuntimeProject m_FrameProject;
        private DtmContainerManagerFdt1 m_DtmContainerManager;

        public DtmRuntimeFactoryProjectScopeFdt1(IBaseAspects aspects, IDtmRuntimeProject frameProject)
            : base(aspects)
        {
            m_FrameProject = frameProject;
            // the project's own interop manager: the interops it makes resolve the project from the project's container
            IocContainer.RegisterInstance<IDtmInteropManagerFdt1>(new DtmInteropManagerFdt1(this), false);
        }

        public IDtmContainerManagerBase CreateDtmContainerManager(IEnvironment environment)
        {
            // Only one container manager may exist per factory; a second call throws instead of replacing the manager
            // held by the list items.
            if (m_DtmContainerManager != null)
            {
                throw new InvalidOperationException("DTM container manager already created");
            }

            m_DtmContainerManager = new DtmContainerManagerFdt1(this, m_FrameProject, environment);
            return m_DtmContainerManager;
        }

        public IDtmRuntimeListItem CreateDtmListItem(IDtmData dtmData, ITypeInfoProvider typeInfoProvider)
        {
            return new DtmListItemFdt1(this, m_DtmContainerManager, m_FrameProject.RuntimeDtmList, dtmData, typeInfoProvider);
        }

        /// <summary>
        /// The list item is made with the type of the node; the DTM itself and its data are imported afterwards through
        /// <see cref="IDtmRuntimeListItem.ImportDtm"/>.
        /// </summary>
        public IDtmRuntimeListItem CreateDtmListItem(DtmNode dtmNode, IDtmData dtmData, ImportBehavior importBehavior)
        {
            var typeInfo = CreateTypeInfoProvider(dtmNode, !importBehavior.NotStartDtm && !importBehavior.SucceedEvenDtmNotInstalled);
            return new DtmListItemFdt1(this, m_DtmContainerManager, m_FrameProject.RuntimeDtmList, dtmData, typeInfo);
        }

        /// <summary>
        /// Reads the type of the DTM from the FDT 1.2 DTM information of the node (ProgId, device type, FDT version).
        /// When the type is in the catalog the catalog's entry is returned; when it is not, the type read from the node
        /// is returned, or, with <paramref name="checkCatalog"/> set, an exception is thrown.
        /// </summary>
        public ITypeInfoProvider CreateTypeInfoProvider(DtmNode dtmNode, bool checkCatalog)
        {
            var fdt1DtmNode = dtmNode as Fdt1DtmNode;
            if (fdt1DtmNode == null)
            {
                throw new ArgumentException("DTM node type do not match the supported DTM node type");
            }

            XmlNamespaceManager namespaceManager;
            XmlDocument dtmInfo = IocContainer.Resolve<IFdt1Validator>(true).ValidateXmlDataDocument(fdt1DtmNode.DtmInfoXml, out namespaceManager);
            namespaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            XmlElement documentElement = dtmInfo.DocumentElement;
            if (documentElement == null)
            {
                throw new InvalidXMLException(this, TopologyImportExportManagerResources.ImportExportXML007);
            }

            namespaceManager.AddNamespace("topology", "http://www.fdtgroup.org/SAAB/Common/FDT1.2/ProjectTopology");
            string progId = DtmListItemFdt1.FindProgId(documentElement, namespaceManager);
            DtmCategory dtmType = XmlFunctions.GetDtmType(progId, fdt1DtmNode.DtmInfoXml, this);
            // the FDT version and the device type as DTMImportExportData writes them: FDTInfo and the DtmDeviceType of the type information
            namespaceManager.AddNamespace("fdtCommon", FDT1Common.FDTCommonProjectTopologyNamespaceUri);
            var fdtInfo = (XmlElement)documentElement.SelectSingleNode(".//fdtCommon:FDTInfo", namespaceManager);
            FDTVersion fdtVersion = fdtInfo == null ? InternalFactoryFdt1.CreateFdtVersion(fdt1DtmNode.DtmInfoXml, dtmType)
                : new FDTVersion(string.Join(".", fdtInfo.GetAttribute("Major"), fdtInfo.GetAttribute("Minor"), fdtInfo.GetAttribute("Release"), fdtInfo.GetAttribute("Build")));
            namespaceManager.AddNamespace("d", DeviceTypeFdt1.GetNamespace(fdtVersion));
            XmlNode deviceType = documentElement.SelectSingleNode("d:DtmDeviceType", namespaceManager);
            ITypeInfoProvider typeInfo = new TypeInfoProviderFdt1(dtmType, progId, deviceType == null ? string.Empty : deviceType.OuterXml, fdtVersion);

            using (var catalogProxy = m_FrameProject.GetCatalogProxy())
            {
                var typeInfoEntry = catalogProxy.GetDeviceTypeInfoEntry(typeInfo);
                if (typeInfoEntry != null)
                {
                    return new TypeInfoProviderFdt1(typeInfoEntry);
                }
            }

            if (checkCatalog)
            {
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.RuntimeFrameExceptionTheDtmCanNotBeImported, GuidConverter.GuidToString(dtmNode.DtmSystemTag));
                LogEvent(LogEventTypeEnum.Error, message);
                throw new DTMNotInstalledException(this, GuidConverter.GuidToString(dtmNode.DtmSystemTag), message);
            }

            return typeInfo;
        }

        /// <summary>An FDT 1.2 DTM has no FDT 2 type.</summary>
        public TypeInfo GetActiveType(DtmNode dtmNode)
        {
            if (!(dtmNode is Fdt1DtmNode))
            {
                throw new ArgumentException("DTM node type do not match the supported DTM node type");
            }

            return null;
        }

        public ICommChannelContainer CreateCommChannelContainer(IDtmContainer dtmContainer, string channelId, Guid childDtmSystemTag)
        {
            var fdt1DtmContainer = dtmContainer as IDtmContainerFdt1;
            if (fdt1DtmContainer == null)
            {
                throw new ArgumentException("DTM container type do not match the supported DTM container type", nameof(dtmContainer));
            }

            return new DtmCommChannelContainerFdt1(this, fdt1DtmContainer, channelId);
        }

        /// <summary>The environment's channels are FDT 2 or FDT 3 channels; FDT 1.2 DTMs reach them through the interop.</summary>
        public ICommChannelContainer CreateCommChannelContainer(IEnvironmentCommChannels environmentCommChannels, string channelId, Guid childDtmSystemTag)
        {
            throw new FdtVersionDisabledException(this, "FDT 1.2 DTMs have no communication channels of the environment.", InternalModuleInfo.MajorFdtVersion);
        }

        public CommChannelInfo GetEnvironmentCommChannelInfo(IEnvironmentCommChannels environmentCommChannels, string channelId)
        {
            throw new FdtVersionDisabledException(this, "FDT 1.2 DTMs have no communication channels of the environment.", InternalModuleInfo.MajorFdtVersion);
        }
    }
}
