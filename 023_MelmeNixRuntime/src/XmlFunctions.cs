using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.XPath;
using Fdt;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.Runtime
{
    using Fdt.Dtm;

    /// <summary>
    /// Defines XML-related functions of the framework.
    /// </summary>
    internal static class XmlFunctions
    {
        /// <summary>
        /// Creates an xml that defines the operation phase sent to the DTM.
        /// </summary>
        /// <param name="operationPhase">The operation phase.</param>
        /// <returns>The XML that has been created.</returns>
        public static string CreateFdtOperationPhaseXml(OperationPhaseEnum operationPhase)
        {
            // Every builder writes into a StringWriter and adds the declaration with WriteRaw, so
            // the returned text has a declaration with a version and no encoding attribute.
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            xtw.WriteRaw("<?xml version=\"1.0\"?>");

            xtw.WriteStartElement("FDT");
            // The default namespace names the schema of this message, and the fdt prefix is bound
            // for the shared data types, as in the other builders.
            xtw.WriteAttributeString("xmlns", null, null, "x-schema:FDTOperationPhaseSchema.xml");
            xtw.WriteAttributeString("xmlns", "fdt", null, "x-schema:FDTDataTypesSchema.xml");
            // The enum member name is written as it stands, so member names must match the
            // schema's operationPhase values.
            xtw.WriteAttributeString("operationPhase", operationPhase.ToString());
            xtw.WriteEndElement();
            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Creates an xml that defines the user information and is sent to the DTM.
        /// </summary>
        /// <param name="projectName">Name of the project which is currently created or opened. <c>null</c> if it is a pure login session.</param>
        /// <param name="userInformation">Information about the logged in user.</param>
        /// <returns>The xml that has been created.</returns>
        public static string CreateFdtUserInformationXml(string projectName, UserInformation userInformation)
        {
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            xtw.WriteRaw("<?xml version=\"1.0\"?>");

            xtw.WriteStartElement("FDT");
            xtw.WriteAttributeString("xmlns", null, null, "x-schema:FDTUserInformationSchema.xml");
            xtw.WriteAttributeString("xmlns", "fdt", null, "x-schema:FDTDataTypesSchema.xml");

            xtw.WriteStartElement("FDTUserInformation");
            // projectName may be null for a pure login session.
            xtw.WriteAttributeString("projectName", projectName);
            xtw.WriteAttributeString("userName", userInformation.UserName);

            // Any role not handled below is sent as "observer".
            string userRole = "observer";
            bool administrator = false;
            switch (userInformation.UserRole)
            {
                // An administrator is sent as a planning engineer and gets administrator="1";
                // every other role gets "0".
                case UserRoleEnum.administrator:
                    administrator = true;
                    userRole = "planningEngineer";
                    break;
                case UserRoleEnum.maintenanceEngineer:
                    userRole = "maintenance";
                    break;
                case UserRoleEnum.planningEngineer:
                    userRole = "planningEngineer";
                    break;
                case UserRoleEnum.systemObserver:
                    userRole = "observer";
                    break;
                case UserRoleEnum.systemOperator:
                    userRole = "operator";
                    break;
            }

            xtw.WriteAttributeString("userLevel", userRole);

            // The optional attributes are left out when they are null or empty, not written as
            // empty strings.
            if (!string.IsNullOrEmpty(userInformation.SessionInfo))
            {
                xtw.WriteAttributeString("sessionDescription", userInformation.SessionInfo);
            }

            if (!string.IsNullOrEmpty(userInformation.MachineInfo))
            {
                xtw.WriteAttributeString("loginLocation", userInformation.MachineInfo);
            }

            xtw.WriteAttributeString("administrator", administrator ? "1" : "0");
            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Creates the XML which describes the DTM environment used by the 1.2 FDT frame.
        /// </summary>
        /// <param name="fdtVersion">The FDT version.</param>
        /// <returns>XML containing the DTM environment information.</returns>
        public static string CreateDtmEnvironmentInformationXml(FDTVersion fdtVersion)
        {
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            xtw.WriteRaw("<?xml version=\"1.0\"?>");
            xtw.WriteStartElement("FDT");
            xtw.WriteAttributeString(
                "xmlns",
                null,
                null,
                "x-schema:DTMEnvironmentSchema.xml");
            xtw.WriteAttributeString(
                "xmlns",
                "fdt",
                null,
                "x-schema:FDTDataTypesSchema.xml");
            xtw.WriteAttributeString(
                "xmlns",
                "fdtvers",
                null,
                "x-schema:DTMInformationSchema.xml");
            xtw.WriteAttributeString(
                "xmlns",
                "appId",
                null,
                "x-schema:FDTApplicationIdSchema.xml");
            // Each version part is written with the invariant culture, so the numbers never carry
            // culture-specific digits or separators.
            xtw.WriteStartElement("FrameVersion");
            xtw.WriteStartElement("fdtvers:FDTVersion");
            xtw.WriteAttributeString(
                "major",
                fdtVersion.Major.ToString(CultureInfo.InvariantCulture));
            xtw.WriteAttributeString(
                "minor",
                fdtVersion.Minor.ToString(CultureInfo.InvariantCulture));
            xtw.WriteAttributeString(
                "release",
                fdtVersion.Release.ToString(CultureInfo.InvariantCulture));
            xtw.WriteAttributeString(
                "build",
                fdtVersion.Build.ToString(CultureInfo.InvariantCulture));
            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Creates the XML in the format of the DTM Init Schema.
        /// </summary>
        /// <param name="dtmDeviceTypeInformation">Information about the device type.</param>
        /// <returns>The DTM Init XML.</returns>
        public static string CreateDtmInitXml(TypeInfoProvider dtmDeviceTypeInformation)
        {
            // Block (BTM) types use the Btm schema and the BtmBlockType element; every other
            // category uses DtmDeviceType.
            var isBlockType = dtmDeviceTypeInformation.DTMType == DtmCategory.SubDevice;

            // Only FDT 1.2x type info carries a device-type XML; any other provider gets null.
            if (dtmDeviceTypeInformation is Fdt12xTypeInfoProvider)
            {
                var xd = new XmlDocument();
                xd.LoadXml(((Fdt12xTypeInfoProvider)dtmDeviceTypeInformation).XmlDeviceTypeInfo);
                XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(xd.NameTable);
                nameSpaceManager.AddNamespace("ns", "x-schema:DTMInitSchema.xml");
                nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

                if (isBlockType)
                {
                    nameSpaceManager.AddNamespace("btm", "x-schema:BtmDataTypesSchema.xml");
                }

                string xpath = isBlockType ? "//btm:BtmBlockType" : "//fdt:DtmDeviceType";

                // The selected element is copied verbatim into the new FDT root. If the element is
                // missing, the cast gives null and OuterXml throws.
                var deviceTypeElement = (XmlElement)xd.SelectSingleNode(xpath, nameSpaceManager);

                var sw = new StringWriter(CultureInfo.InvariantCulture);
                var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };
                xtw.WriteRaw("<?xml version=\"1.0\"?>");
                xtw.WriteStartElement("FDT");
                xtw.WriteAttributeString(
                    "xmlns",
                    null,
                    null,
                    isBlockType ? "x-schema:BtmInitSchema.xml" : "x-schema:DTMInitSchema.xml");
                xtw.WriteAttributeString(
                    "xmlns",
                    "fdt",
                    null,
                    "x-schema:FDTDataTypesSchema.xml");
                xtw.WriteAttributeString(
                    "xmlns",
                    "dtmInfo",
                    null,
                    "x-schema:DTMInformationSchema.xml");
                if (isBlockType)
                {
                    xtw.WriteAttributeString(
                    "xmlns",
                    "btm",
                    null,
                    "x-schema:BtmDataTypesSchema.xml");
                }

                // WriteRaw copies the element text unchanged, so its prefixes rely on the fdt,
                // dtmInfo and btm declarations written on the root just above.
                xtw.WriteRaw(deviceTypeElement.OuterXml);
                xtw.WriteEndElement();
                xtw.Close();

                return sw.ToString();
            }

            return null;
        }

        /// <summary>
        /// Creates the XML in the format of the Type Request Schema.
        /// </summary>
        /// <param name="dtmDeviceTypeXml">The device type xml.</param>
        /// <returns>The Type Request XML.</returns>
        public static string CreateTypeRequestXml(string dtmDeviceTypeXml)
        {
            var doc = new XmlDocument();
            doc.LoadXml(dtmDeviceTypeXml);

            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:TypeRequestSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nameSpaceManager.AddNamespace("btm", "x-schema:BtmDataTypesSchema.xml");

            // A device type is tried first and a block type second. When the XML holds neither,
            // node is null and line 267 throws.
            XmlNode node = doc.SelectSingleNode("//fdt:DtmDeviceType", nameSpaceManager) ?? doc.SelectSingleNode("//btm:BtmBlockType", nameSpaceManager);

            var deviceTypeElement = (XmlElement)node;

            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };
            xtw.WriteRaw("<?xml version=\"1.0\"?>");
            xtw.WriteStartElement("FDT");
            xtw.WriteAttributeString(
                "xmlns",
                null,
                null,
                "x-schema:TypeRequestSchema.xml");
            xtw.WriteAttributeString(
                "xmlns",
                "fdt",
                null,
                "x-schema:FDTDataTypesSchema.xml");
            // The btm prefix is declared on every type request, whether or not the copied element
            // uses it.
            xtw.WriteAttributeString(
                "xmlns",
                "btm",
                null,
                "x-schema:BtmDataTypesSchema.xml");
            xtw.WriteRaw(deviceTypeElement.OuterXml);
            xtw.WriteEndElement();
            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Creates an xml that defines a function call. This functioncall is sent to the DTM.
        /// </summary>
        /// <param name="functionId">The function id.</param>
        /// <param name="applicationId">The application id.</param>
        /// <param name="operationPhase">The operation phase.</param>
        /// <returns>The XML that has been created.</returns>
        public static string CreateFunctionCallXml(string functionId, string applicationId, OperationPhaseEnum operationPhase)
        {
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            xtw.WriteRaw("<?xml version=\"1.0\"?>");

            xtw.WriteStartElement("FDT");
            xtw.WriteAttributeString("xmlns", null, null, "x-schema:DTMFunctionCallSchema.xml");
            xtw.WriteAttributeString("xmlns", "func", null, "x-schema:DTMFunctionsSchema.xml");
            xtw.WriteAttributeString("xmlns", "appId", null, "x-schema:FDTApplicationIdSchema.xml");
            xtw.WriteAttributeString(
                "xmlns",
                "ops",
                null,
                "x-schema:FDTOperationPhaseSchema.xml");

            xtw.WriteStartElement("FDTFunctionCall");
            // functionId and operationPhase are prefixed attributes, so the func and ops
            // declarations on the root must stay.
            xtw.WriteAttributeString("func:functionId", functionId);
            xtw.WriteAttributeString("ops:operationPhase", operationPhase.ToString());

            // The ApplicationId child is written only for a non-empty application id.
            if (!string.IsNullOrEmpty(applicationId))
            {
                xtw.WriteStartElement("appId:ApplicationId");
                xtw.WriteAttributeString("applicationId", applicationId);
                xtw.WriteEndElement();
            }

            xtw.WriteEndElement();
            xtw.WriteEndElement();
            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Creates an target xml for a given DTM parameters xml and a state xml.
        /// </summary>
        /// <param name="deviceData">The Dtm parameters xml.</param>
        /// <param name="storageState">State of the storage.</param>
        /// <param name="datasetState">Entire or partial dataset state.</param>
        /// <returns>The combined target xml.</returns>
        [SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes",
            Justification = "Any exception, the validation might return, should be caught to catch 'unknown' errors in the 2.0 interface.")]
        public static string CreateDtmParametersXml(string deviceData, string storageState, string datasetState)
        {
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            xtw.WriteRaw("<?xml version=\"1.0\"?>");

            xtw.WriteStartElement("FDT");
            xtw.WriteAttributeString("xmlns", null, null, "x-schema:DTMParameterSchema.xml");
            xtw.WriteAttributeString("xmlns", "fdt", null, "x-schema:FDTDataTypesSchema.xml");
            // storageState and datasetState are written as given; null gives an empty attribute.
            xtw.WriteAttributeString("fdt:storageState", storageState);
            xtw.WriteAttributeString("fdt:dataSetState", datasetState);

            var xd = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(xd.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMProtocolsSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nameSpaceManager.AddNamespace("dtmInfo", "x-schema:DTMInformationSchema.xml");

            // If deviceData does not parse, or has no DtmDeviceType so that OuterXml fails on
            // null, the catch embeds deviceData raw in place of the element.
            try
            {
                xd.LoadXml(deviceData);
                XmlNode deviceTypeElement = xd.SelectSingleNode("//fdt:DtmDeviceType", nameSpaceManager);
                xtw.WriteRaw(deviceTypeElement.OuterXml);
            }
            catch
            {
                xtw.WriteRaw(deviceData);
            }

            // An empty DtmDevice tag is always added, so GetTagFromParameterXml and
            // SetTagInParameterXml can find ns:FDT/ns:DtmDevice.
            xtw.WriteStartElement("DtmDevice");
            xtw.WriteAttributeString("fdt:tag", string.Empty);
            xtw.WriteEndElement();

            xtw.WriteEndElement();

            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Creates an target xml for a given DTM parameters xml and a state xml.
        /// </summary>
        /// <param name="deviceData">The Dtm parameters xml.</param>
        /// <param name="storageState">State of the storage.</param>
        /// <param name="datasetState">Entire or partial dataset state.</param>
        /// <returns>
        /// The combined target xml.
        /// </returns>
        [SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes",
            Justification =
                "Any exception, the validation might return, should be caught to catch 'unknown' errors in the 2.0 interface.")]
        public static string CreateBtmParametersXml(string deviceData, string storageState, string datasetState)
        {
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            xtw.WriteRaw("<?xml version=\"1.0\"?>");

            xtw.WriteStartElement("FDT");
            xtw.WriteAttributeString("xmlns", null, null, "x-schema:BtmParameterSchema.xml");
            xtw.WriteAttributeString("xmlns", "fdt", null, "x-schema:FDTDataTypesSchema.xml");
            xtw.WriteAttributeString("xmlns", "btm", null, "x-schema:BtmDataTypesSchema.xml");
            xtw.WriteAttributeString("fdt:storageState", storageState);
            xtw.WriteAttributeString("fdt:dataSetState", datasetState);

            var xd = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(xd.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMProtocolsSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nameSpaceManager.AddNamespace("dtmInfo", "x-schema:DTMInformationSchema.xml");
            nameSpaceManager.AddNamespace("btm", "x-schema:BtmDataTypesSchema.xml");

            // Same fallback as for devices: a failed parse or a missing BtmBlockType embeds
            // deviceData raw.
            try
            {
                xd.LoadXml(deviceData);
                XmlNode deviceTypeElement = xd.SelectSingleNode("//btm:BtmBlockType", nameSpaceManager);
                xtw.WriteRaw(deviceTypeElement.OuterXml);
            }
            catch
            {
                xtw.WriteRaw(deviceData);
            }

            // BtmBlock is the block counterpart of DtmDevice; the tag helpers look for it when the
            // type is a block.
            xtw.WriteStartElement("BtmBlock");
            xtw.WriteAttributeString("fdt:tag", string.Empty);
            xtw.WriteEndElement();

            xtw.WriteEndElement();

            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Gets the DTM type.
        /// </summary>
        /// <param name="progId">The prog id.</param>
        /// <param name="deviceTypeXml">The device type XML.</param>
        /// <param name="baseAspects">The base aspects.</param>
        /// <returns>Type of the DTM.</returns>
        public static DtmCategory GetDtmType(string progId, string deviceTypeXml, BaseAspects baseAspects)
        {
            // The checks run in a fixed order and the first match wins: module, then BTM, then the
            // protocol checks. A module that also declares protocols is still a
            // CommunicationModule.
            var framework = GetCategoryManager(baseAspects);
            bool isModule = framework.IsClassOfCategory(progId, "CATID_FDT_MODULE");

            if (isModule)
            {
                return DtmCategory.CommunicationModule;
            }

            var isBlockType = framework.IsClassOfCategory(progId, "CATID_FDT_BTM");

            if (isBlockType)
            {
                return DtmCategory.SubDevice;
            }

            // A null or empty protocol list counts as "supports no communication".
            var supportedBusProtocols = GetSupportedBusProtocols(deviceTypeXml);
            var supportsCommunication = supportedBusProtocols != null && supportedBusProtocols.Length > 0;

            // A DTM is a plain Device only if it supports no protocols and is also not registered
            // in the communication category.
            if (!supportsCommunication && !framework.IsClassOfCategory(progId, "CATID_FDT_COMMUNICATION"))
            {
                return DtmCategory.Device;
            }

            var requiredBusProtocols = GetRequiredBusProtocols(deviceTypeXml);
            var isBusChild = requiredBusProtocols != null && requiredBusProtocols.Length > 0;

            // ChildCommunication needs both required and supported protocols. Any other
            // communication DTM, including a communication-category DTM with no protocols, is
            // HostCommunication.
            if (!(isBusChild && supportsCommunication))
            {
                return DtmCategory.HostCommunication;
            }

            return DtmCategory.ChildCommunication;
        }

        /// <summary>
        /// Gets the tag from parameter xml.
        /// </summary>
        /// <param name="parameterXml">The parameter xml.</param>
        /// <param name="type">The type.</param>
        /// <returns>The tag from DtmDeviceTag of parameter xml.</returns>
        [SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes",
            Justification = "Any exception, the validation might return, should be caught to catch 'unknown' errors in the 2.0 interface.")]
        public static string GetTagFromParameterXml(string parameterXml, DtmCategory type)
        {
            var isBlockType = type == DtmCategory.SubDevice;
            var xd = new XmlDocument();
            xd.LoadXml(parameterXml);
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(xd.NameTable);
            nameSpaceManager.AddNamespace("ns", isBlockType ? "x-schema:BtmParameterSchema.xml" : "x-schema:DTMParameterSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            // The path is relative to the document, so the FDT element must be the root and must
            // be in the parameter-schema namespace chosen above.
            string path = isBlockType ? "ns:FDT/ns:BtmBlock" : "ns:FDT/ns:DtmDevice";
            var deviceTypeElement = (XmlElement)xd.SelectSingleNode(path, nameSpaceManager);
            // GetAttribute returns an empty string, not null, when fdt:tag is absent. A missing
            // DtmDevice or BtmBlock element throws at this line.
            return deviceTypeElement.GetAttribute("fdt:tag");
        }

        /// <summary>
        /// Sets the tag in parameter xml.
        /// </summary>
        /// <param name="parameterXml">The parameter xml.</param>
        /// <param name="tag">The tag.</param>
        /// <param name="type">The type.</param>
        /// <returns>The changed xml.</returns>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "Any exception, the validation might return, should be caught to catch 'unknown' errors in the 2.0 interface.")]
        public static string SetTagInParameterXml(string parameterXml, string tag, DTMType type)
        {
            // This overload takes DTMType, not DtmCategory, so block detection here depends on
            // DTMType.block.
            var isBlockType = type == DTMType.block;
            var xd = new XmlDocument();
            xd.LoadXml(parameterXml);
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(xd.NameTable);
            nameSpaceManager.AddNamespace("ns", isBlockType ? "x-schema:BtmParameterSchema.xml" : "x-schema:DTMParameterSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            string path = isBlockType ? "ns:FDT/ns:BtmBlock" : "ns:FDT/ns:DtmDevice";

            var deviceTypeElement = (XmlElement)xd.SelectSingleNode(path, nameSpaceManager);
            // SetAttribute with the qualified name reuses the fdt prefix already declared in the
            // document.
            deviceTypeElement.SetAttribute("fdt:tag", tag);

            // The document is returned as InnerXml, so the original declaration and formatting are
            // not kept exactly.
            return xd.InnerXml;
        }

        /// <summary>
        /// Gets the bus protocols as the given category type.
        /// </summary>
        /// <param name="protocolsXml">The protocols XML.</param>
        /// <param name="categoryType">Type of the category.</param>
        /// <returns>List of busCategories as the given <paramref name="categoryType"/>.</returns>
        public static BusCategory[] GetBusProtocolsAs(string protocolsXml, BusCategory.CategoryType categoryType)
        {
            var busProtocolInfos = Fdt1Runtime.Transformers.BusCategoryTransformer.GetBusProtocolInfos(protocolsXml);

            // Each category is cloned before CommunicationType is overwritten, so the infos
            // returned by the transformer are not changed.
            return busProtocolInfos.Select(
                busProtocolInfo =>
                    {
                        BusCategory busCategory = busProtocolInfo.BusCategory.Clone();
                        busCategory.CommunicationType = categoryType;
                        return busCategory;
                    }).ToArray();
        }

        /// <summary>
        /// Gets the supported bus protocols.
        /// </summary>
        /// <param name="xmlProtocols">The XML protocols.</param>
        /// <returns>List of supported busCategories.</returns>
        public static BusCategory[] GetSupportedBusProtocols(string xmlProtocols)
        {
            return GetBusProtocols(xmlProtocols, true);
        }

        /// <summary>
        /// Gets the required bus protocols.
        /// </summary>
        /// <param name="xmlProtocols">The XML protocols.</param>
        /// <returns>List of required busCategories.</returns>
        public static BusCategory[] GetRequiredBusProtocols(string xmlProtocols)
        {
            return GetBusProtocols(xmlProtocols, false);
        }

        /// <summary>
        /// Gets the channel ids from parameter xml.
        /// </summary>
        /// <param name="parameterXml">The parameter XML.</param>
        /// <param name="additionalChannelInfos">Reference to the additional channel infos.</param>
        /// <returns>Array of channel ids as string.</returns>
        [SuppressMessage(
            "Microsoft.Usage",
            "CA2202:Do not dispose objects multiple times",
            Justification = "Is correctly handled as description say.")]
        public static string[] GetChannelIdsFromParameterXml(string parameterXml, out string[] additionalChannelInfos)
        {
            var doc = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMParameterSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            doc.LoadXml(parameterXml);

            // as we do not know all possible tags of the <info> element we have to use inner Xml instead of createNavigator during GetChildrenOfNodes
            XmlNodeList channelReferencing = doc.SelectNodes("//fdt:ChannelReference", nameSpaceManager);

            var channelGUIDs = new List<string>();
            var channelInfoList = new List<string>();
            // Each ChannelReference adds one id and one info entry at the same index, so the two
            // arrays stay the same length and in document order.
            if (channelReferencing != null && channelReferencing.Count > 0)
            {
                foreach (XmlNode channelReference in channelReferencing)
                {
                    // A ChannelReference without idref throws a NullReferenceException here.
                    channelGUIDs.Add(channelReference.Attributes["idref"].Value);
                    // InnerXml keeps every child of the reference as text, because the info
                    // element's possible tags are open-ended.
                    string innerXml = channelReference.InnerXml;
                    channelInfoList.Add(innerXml);
                }
            }

            additionalChannelInfos = channelInfoList.ToArray();
            return channelGUIDs.ToArray();
        }

        /// <summary>
        /// Gets the comm channel infos from parameter xml.
        /// </summary>
        /// <param name="parameterXml">The parameter XML.</param>
        /// <returns>The comm channels infos.</returns>
        [SuppressMessage(
            "Microsoft.Usage",
            "CA2202:Do not dispose objects multiple times",
            Justification = "Is correctly handled as description say.")]
        public static FdtList<CommChannelInfo> GetCommChannelInfosFromParameterXml(string parameterXml)
        {
            var doc = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMParameterSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            doc.LoadXml(parameterXml);

            // as we do not know all possible tags of the <info> element we have to use inner Xml instead of createNavigator during GetChildrenOfNodes
            XmlNodeList channelReferencing = doc.SelectNodes("//fdt:ChannelReference", nameSpaceManager);

            var commChannelList = new FdtList<CommChannelInfo>();
            if (channelReferencing != null)
            {
                foreach (XmlNode channelReference in channelReferencing)
                {
                    // References with no attribute collection are skipped entirely, not added with
                    // an empty guid.
                    if (channelReference.Attributes != null)
                    {
                        List<BusCategory> busCategoryList = null;
                        string guid = channelReference.Attributes["idref"].Value;
                        XmlNodeList busCategories = channelReference.SelectNodes("fdt:ChannelInformation/fdt:BusCategories/fdt:BusCategory", nameSpaceManager);
                        // SelectNodes does not return null here, so busCategoryList is always a
                        // list, possibly empty, never null.
                        if (busCategories != null)
                        {
                            busCategoryList = new List<BusCategory>();
                            foreach (XmlNode busCategory in busCategories)
                            {
                                if (busCategory.Attributes != null)
                                {
                                    // busCategory is required and must be a GUID string;
                                    // busCategoryName is optional and becomes empty.
                                    string currentCategory = busCategory.Attributes["busCategory"].Value;
                                    XmlAttribute busCategoryName = busCategory.Attributes["busCategoryName"];
                                    string busCategoryNameString = busCategoryName == null ? string.Empty : busCategoryName.Value;

                                    // Categories read from channel references are always marked
                                    // Supported.
                                    var bCategory = new BusCategory(
                                        new Guid(currentCategory),
                                        busCategoryNameString,
                                        BusCategory.CategoryType.Supported);
                                    busCategoryList.Add(bCategory);
                                }
                            }
                        }

                        var commChannelInfo = new CommChannelInfo(guid, busCategoryList);

                        commChannelList.Add(commChannelInfo);
                    }
                }
            }

            return commChannelList;
        }

        /// <summary>
        /// Creates an empty DtmItemInfoList xml.
        /// </summary>
        /// <returns>
        /// Xml of empty DtmItemInfoList
        /// </returns>
        public static string CreateEmptyDtmItemInfoListXml()
        {
            // Built by concatenation because the text is fixed. It must stay in line with the
            // DTMItemListSchema namespaces used elsewhere.
            string result = "<?xml version=\"1.0\"?>" + "<FDT xmlns=\"" + "x-schema:DTMItemListSchema.xml" + "\" xmlns:fdt=\"" + "x-schema:FDTDataTypesSchema.xml" + "\">" + "<DtmItemInfoList/></FDT>";

            return result;
        }

        /// <summary>
        /// Gets the supported data set formats.
        /// </summary>
        /// <param name="xmlDocument">The document containing the InitInformation.</param>
        /// <returns>An array containing all supported <see cref="DataSetFormat" />.</returns>
        [SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes",
            Justification = "If we receive any exception, just give back an empty list of data set formats.")]
        public static DataSetFormat[] GetSupportedDataSetFormats(string xmlDocument)
        {
            var doc = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMInitSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

            // A document that does not parse gives an empty array instead of an exception.
            try
            {
                doc.LoadXml(xmlDocument);
            }
            catch
            {
                return new DataSetFormat[0];
            }

            XmlNodeList supportedDataSetFormats = doc.SelectNodes("//fdt:DataSetFormats/fdt:Supported", nameSpaceManager);

            if (supportedDataSetFormats == null || supportedDataSetFormats.Count == 0)
            {
                return new DataSetFormat[0];
            }

            var formats = new List<DataSetFormat>();

            foreach (XmlNode dataSetFormat in supportedDataSetFormats)
            {
                XmlAttributeCollection attributes = dataSetFormat.Attributes;
                // dataSetID is required; a Supported element without it throws here.
                XmlAttribute dataSetID = attributes["dataSetID"];
                string dataSetIDString = dataSetID.Value;
                XmlAttribute description = attributes["description"];
                string descriptionString = description == null ? string.Empty : description.Value;
                // When levelOfSupport is missing the format counts as Partial. The value is
                // matched without regard to case, and an unknown value throws.
                DataSetFormat.SupportLevelEnum supportLevel = DataSetFormat.SupportLevelEnum.Partial;
                XmlAttribute levelOfSupport = attributes["levelOfSupport"];
                if (levelOfSupport != null)
                {
                    supportLevel = (DataSetFormat.SupportLevelEnum)Enum.Parse(typeof(DataSetFormat.SupportLevelEnum), levelOfSupport.Value, true);
                }

                var currentDataSetFormat = new DataSetFormat(dataSetIDString, descriptionString, supportLevel);
                formats.Add(currentDataSetFormat);
            }

            return formats.ToArray();
        }

        /// <summary>
        /// Gets the current data set format.
        /// </summary>
        /// <param name="xmlDocument">The document containing the InitInformation.</param>
        /// <returns>The current data set format</returns>
        [SuppressMessage(
            "Microsoft.Design",
            "CA1031:DoNotCatchGeneralExceptionTypes",
            Justification = "If we receive any exception, just give back no data set format, which means probably a plain data set.")]
        public static DataSetFormat GetCurrentDataSetFormat(string xmlDocument)
        {
            var doc = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMInitSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");

            // A document that does not parse, or one without a Current element, gives null. The
            // attribute comment reads that as probably a plain data set.
            try
            {
                doc.LoadXml(xmlDocument);
            }
            catch
            {
                return null;
            }

            XmlNode currentDataFormat = doc.SelectSingleNode("//fdt:DataSetFormats/fdt:Current", nameSpaceManager);

            if (currentDataFormat == null)
            {
                return null;
            }

            XmlAttributeCollection attributes = currentDataFormat.Attributes;
            XmlAttribute dataSetID = attributes["dataSetID"];
            string dataSetIDString = dataSetID.Value;
            XmlAttribute description = attributes["description"];
            string descriptionString = description == null ? string.Empty : description.Value;

            // The current format is built without a support level; only supported formats carry
            // one.
            var currentDataSetFormat = new DataSetFormat(dataSetIDString, descriptionString);
            return currentDataSetFormat;
        }

        /// <summary>
        /// Gets the default function id.
        /// </summary>
        /// <param name="functionXml">The function XML.</param>
        /// <param name="online">if set to <c>true</c> [online].</param>
        /// <param name="doNotDetectOptionalDefaultFunctionId">
        /// if set to <c>true</c>, only the @defaultFunctionId attribute on the FDT element is analysed.
        /// </param>
        /// <returns>
        /// The function id which should be executed as default, or <c>null</c>.
        /// </returns>
        [SuppressMessage(
            "Microsoft.Usage",
            "CA2202:Do not dispose objects multiple times",
            Justification = "Is correctly handled as description say.")]
        public static string GetDefaultFunctionId(string functionXml, bool online, bool doNotDetectOptionalDefaultFunctionId)
        {
            // Null or empty input gives null before any parsing. Malformed non-empty input throws
            // from LoadXml.
            if (string.IsNullOrEmpty(functionXml))
            {
                return null;
            }

            var doc = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMFunctionsSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nameSpaceManager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");
            doc.LoadXml(functionXml);

            // An explicit defaultFunctionId on the root always wins. If it is present but empty,
            // the result is null and no search is done.
            XmlNode defaultFunctionIdNode = doc.SelectSingleNode("ns:FDT/@defaultFunctionId", nameSpaceManager);
            if (defaultFunctionIdNode != null)
            {
                string functionId = defaultFunctionIdNode.Value;
                return !string.IsNullOrEmpty(functionId) ? functionId : null;
            }

            if (doNotDetectOptionalDefaultFunctionId)
            {
                return null;
            }

            // The search order is: a StandardFunction with the parameterize application id, then a
            // Function listing that id under FDTApplicationIds, then the first usable function in
            // document order.
            string appIdString = online ? "fdtOnlineParameterize" : "fdtOfflineParameterize";

            // appIdString is one of two fixed literals, so the quotes inside the XPath cannot be
            // broken by it.
            string path = "ns:FDT//ns:StandardFunction[appId:ApplicationId/@applicationId='" + appIdString + "']";
            var xmlFunction = (XmlElement)doc.SelectSingleNode(path, nameSpaceManager);

            if (xmlFunction == null)
            {
                path = "ns:FDT//ns:Function[appId:FDTApplicationIds/appId:ApplicationId/@applicationId='" + appIdString + "']";
                xmlFunction = (XmlElement)doc.SelectSingleNode(path, nameSpaceManager);
            }

            if (xmlFunction == null)
            {
                // The union returns nodes in document order, so the first element that qualifies
                // is the first one in the file.
                path = "ns:FDT//ns:StandardFunction | ns:FDT//ns:Function";
                XmlNodeList nodeList = doc.SelectNodes(path, nameSpaceManager);
                if (nodeList != null && nodeList.Count > 0)
                {
                    foreach (XmlNode node in nodeList)
                    {
                        if (node is XmlElement)
                        {
                            xmlFunction = (XmlElement)node;
                            // A Function qualifies only with hasGUI true ("true" or "1" under
                            // XmlConvert). A StandardFunction always qualifies. A non-qualifying
                            // candidate is reset to null so the loop ends with null when nothing
                            // fits.
                            if (xmlFunction.Name == "Function")
                            {
                                // If Function is not marked as having GUI, we may not display it
                                XmlAttribute hasGui = xmlFunction.GetAttributeNode("hasGUI");
                                if (hasGui != null && XmlConvert.ToBoolean(hasGui.Value))
                                {
                                    break;
                                }
                            }
                            else if (xmlFunction.Name == "StandardFunction")
                            {
                                break;
                            }

                            xmlFunction = null;
                        }
                    }
                }
            }

            if (xmlFunction == null)
            {
                return null;
            }

            // A function whose Status has enabled="0" is never returned, even when found by
            // application id. Any other enabled value lets it through.
            var statusElementNode =
                (XmlElement)xmlFunction.SelectSingleNode("ns:Status", nameSpaceManager);
            if (statusElementNode != null)
            {
                XmlNode attribute = xmlFunction.SelectSingleNode("ns:Status/@enabled", nameSpaceManager);

                if (attribute.Value == "0")
                {
                    return null;
                }
            }

            // A chosen function without functionId still yields null.
            XmlAttribute functionIdAttribute = xmlFunction.GetAttributeNode("functionId");

            return functionIdAttribute != null ? functionIdAttribute.Value : null;
        }

        /// <summary>
        /// Gets the default channel function id.
        /// </summary>
        /// <param name="channelFunctionsXml">The channel functions XML.</param>
        /// <param name="online">if set to <c>true</c> [online].</param>
        /// <param name="xmlFunction">The Function to use next.</param>
        /// <param name="doNotDetectOptionalDefaultFunctionId">can be used to manually detect the optional default function id inside the Function element. If this is true, and we receive a @defaultFunctionId attribute, we return back this value in the method, otherwise we return back null.</param>
        /// <returns>
        /// string containing the function id which should be executed as default
        /// </returns>
        [SuppressMessage(
            "Microsoft.Usage",
            "CA2202:Do not dispose objects multiple times",
            Justification = "Is correctly handled as description say.")]
        public static string GetDefaultChannelFunctionId(string channelFunctionsXml, bool online, out XmlElement xmlFunction, bool doNotDetectOptionalDefaultFunctionId)
        {
            var doc = new XmlDocument();
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("ns", "x-schema:DTMChannelFunctionsSchema.xml");
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nameSpaceManager.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");
            doc.LoadXml(channelFunctionsXml);

            // Unlike GetDefaultFunctionId, the root defaultFunctionId must match a
            // StandardFunction or Function with that functionId. Otherwise null is returned and
            // xmlFunction is null.
            XmlNode defaultFunctionIdNode = doc.SelectSingleNode("ns:FDT/@defaultFunctionId", nameSpaceManager);
            if (defaultFunctionIdNode != null)
            {
                string functionId = defaultFunctionIdNode.Value;
                if (string.IsNullOrEmpty(functionId))
                {
                    xmlFunction = null;
                    return null;
                }

                // functionId comes from the document and goes into the XPath literal as is; a
                // value holding a single quote makes the expression invalid.
                string path = "ns:FDT//ns:StandardFunction[@functionId='" + functionId + "']";
                xmlFunction = (XmlElement)doc.SelectSingleNode(path, nameSpaceManager);
                if (xmlFunction == null)
                {
                    path = "ns:FDT//ns:Function[@functionId='" + functionId + "']";
                    xmlFunction = (XmlElement)doc.SelectSingleNode(path, nameSpaceManager);
                }

                return xmlFunction != null ? functionId : null;
            }

            // xmlFunction is always assigned before any return, as an out parameter requires.
            if (doNotDetectOptionalDefaultFunctionId)
            {
                xmlFunction = null;
                return null;
            }

            string appIdString = online ? "fdtOnlineParameterize" : "fdtOfflineParameterize";

            string xPath = "ns:FDT//ns:StandardFunction[appId:ApplicationId/@applicationId='" + appIdString + "']";
            xmlFunction = (XmlElement)doc.SelectSingleNode(xPath, nameSpaceManager);

            if (xmlFunction == null)
            {
                xPath = "ns:FDT//ns:Function[appId:FDTApplicationIds/appId:ApplicationId/@applicationId='" + appIdString + "']";
                xmlFunction = (XmlElement)doc.SelectSingleNode(xPath, nameSpaceManager);
            }

            // The channel fallback takes the first StandardFunction or Function in document order,
            // with no hasGUI or Status check.
            if (xmlFunction == null)
            {
                xPath = "ns:FDT//ns:StandardFunction | ns:FDT//ns:Function";
                XmlNodeList nodeList = doc.SelectNodes(xPath, nameSpaceManager);
                if (nodeList != null && nodeList.Count > 0)
                {
                    foreach (XmlNode node in nodeList)
                    {
                        if (node is XmlElement)
                        {
                            xmlFunction = (XmlElement)node;
                            break;
                        }
                    }
                }
            }

            if (xmlFunction == null)
            {
                return null;
            }

            XmlAttribute functionIdAttribute = xmlFunction.GetAttributeNode("functionId");
            return functionIdAttribute != null ? functionIdAttribute.Value : null;
        }

        /// <summary>
        /// Retrieves an identified part from the given channel path and returns it.
        /// </summary>
        /// <param name="channelPath">The channel path.</param>
        /// <param name="part">The part.</param>
        /// <returns>The extracted part from the channel path.</returns>
        public static string RetrievePartFromChannelPath(string channelPath, int part)
        {
            // Null gives null. A path without '/' throws ArgumentException. For "a/b/c", part 0
            // gives "a" and part 2 gives "c". A part outside the split range throws
            // IndexOutOfRangeException.
            if (channelPath == null)
            {
                return null;
            }

            string[] splitted = channelPath.Split('/');

            if (splitted.Length < 2)
            {
                throw new ArgumentException(
                    Resources.RuntimeFrameResources.ArgumentExceptionInvalidChannelPath,
                    "channelPath");
            }

            return splitted[part];
        }

        /// <summary>
        /// Gets the bus addresses from bus information nodes.
        /// </summary>
        /// <param name="busInformationNodes">The bus information nodes.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>An array containing the found <see cref="BusAddress" />es.</returns>
        public static BusAddress[] GetBusAddressesFromBusInformationNode(
            XmlNodeList busInformationNodes,
            XmlNamespaceManager namespaceManager)
        {
            // Null or empty input gives an empty array, and the namespace manager is then left
            // unchanged.
            if (busInformationNodes == null || busInformationNodes.Count == 0)
            {
                return new BusAddress[0];
            }

            // The dtmParam prefix is added to the caller's manager, which the per-node lookups
            // need.
            namespaceManager.AddNamespace("dtmParam", "x-schema:DTMParameterSchema.xml");

            var busAdresses = new List<BusAddress>();

            foreach (XmlNode node in busInformationNodes)
            {
                BusAddress busAdress = GetBusAddressFromBusInformationNode(node, namespaceManager);
                // Nodes that give no address are skipped, so the result may be shorter than the
                // node list.
                if (busAdress != null)
                {
                    busAdresses.Add(busAdress);
                }
            }

            return busAdresses.ToArray();
        }

        /// <summary>
        /// Gets the matching bus address.
        /// </summary>
        /// <param name="dtmParameterXml">The device type XML.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <returns>
        /// A string with the <see cref="BusAddress" /> for the first found matching <see cref="BusInformation" />.
        /// </returns>
        public static string GetMatchingBusAddress(string dtmParameterXml, Guid protocolId)
        {
            var doc = new XmlDocument();
            doc.LoadXml(dtmParameterXml);
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            nameSpaceManager.AddNamespace("dtmParam", "x-schema:DTMParameterSchema.xml");

            XmlNodeList busInformationList = doc.SelectNodes("//dtmParam:BusInformation", nameSpaceManager);

            // The first BusInformation whose fdt:busCategory equals protocolId wins. Nodes without
            // that attribute are skipped, and a value that is not a GUID throws.
            foreach (XmlNode node in busInformationList)
            {
                if (node.Attributes != null && node.Attributes["fdt:busCategory"] != null)
                {
                    var busCategoryGuid = new Guid(node.Attributes["fdt:busCategory"].Value);

                    if (busCategoryGuid.Equals(protocolId))
                    {
                        BusAddress address = GetBusAddressFromBusInformationNode(
                            node,
                            nameSpaceManager);

                        // GetBusAddressFromBusInformationNode returns null for BusInformation
                        // holding neither UserDefinedBus, SlaveAddress nor MasterSlaveBus, so such
                        // a match throws here.
                        return address.BusAddressString;
                    }
                }
            }

            // "-" stands for no matching bus category.
            return "-";
        }

        /// <summary>
        /// Gets a neutral form of the given XML.
        /// <para>
        /// The returned XML has no namespace definitions and instead of namespaces the node names contain a prefix.
        /// This way XMLs of the old framework (which contains namespace definitions) can be compared to
        /// an XML in the new framework, which does have a namespace defined, but no prefix
        /// (since XmlDocument does not support access to xmlns).
        /// It is also tried to remove the formatting probably effecting string comparisons.
        /// </para>
        /// </summary>
        /// <param name="xmlString">The XML string.</param>
        /// <returns>Neutral form of the given XML</returns>
        internal static string GetNeutralFormOf(string xmlString)
        {
            // Null or empty input is returned unchanged.
            if (string.IsNullOrEmpty(xmlString))
            {
                return xmlString;
            }

            var doc = new XmlDocument();
            doc.LoadXml(xmlString);
            // Attributes and child elements are sorted by name at every level first, so two XMLs
            // that differ only in order give the same text.
            SortXml(doc);

            // The root is rebuilt under its local name, with no namespace. Its attributes are
            // moved over, and its children are renamed the same way.
            var newRoot = doc.CreateElement(doc.DocumentElement.LocalName);

            while (doc.DocumentElement.HasAttributes)
            {
                newRoot.SetAttributeNode(doc.DocumentElement.RemoveAttributeNode(doc.DocumentElement.Attributes[0]));
            }

            while (doc.DocumentElement.HasChildNodes)
            {
                // RenameNode removes the child it is given from the old root, either by
                // RemoveChild or by ReplaceChild followed by AppendChild, so ChildNodes[0] moves
                // on each pass.
                XmlNode newChild = RenameNode(doc.DocumentElement.ChildNodes[0]);
                if (newChild != null)
                {
                    newRoot.AppendChild(newChild);
                }
            }

            doc.RemoveChild(doc.DocumentElement);
            doc.AppendChild(newRoot);

            // An inline Schema element is removed so that documents with and without an embedded
            // schema compare equal.
            XmlNode schemaNode = doc.SelectSingleNode("//Schema");
            if (schemaNode != null && schemaNode.ParentNode != null)
            {
                schemaNode.ParentNode.RemoveChild(schemaNode);
            }

            // This removes xmlns and xmlns:prefix declarations, and xsi attributes, from the
            // serialized text.
            string regExReplaceNamespaceDefinition = "(\\b+xmlns(:\\w+)?=[\"|']([^\"|']+)[\"|'])|(\\b+xsi(:\\w+)?=\"([^\"]+)\")";

            string newXml = Regex.Replace(doc.OuterXml, regExReplaceNamespaceDefinition, string.Empty);
            // This strips "prefix:" from names, for example "fdt:tag" becomes "tag". Any text
            // content with a word followed by a colon and a word is stripped too.
            string regExReplacePrefix = @"(?<=\b)(\w+:)(?=\w+)";

            newXml = Regex.Replace(newXml, regExReplacePrefix, string.Empty);

            // The text is parsed again only when the regexes changed something. If the result no
            // longer parses, the original input is returned, not a half-neutral form.
            if (newXml != doc.OuterXml)
            {
                try
                {
                    doc.LoadXml(newXml);
                }
                catch (XmlException e)
                {
                    string exceptionString = string.Format(
                        "Get neutral form for XML string failed. Converted:\n{0}\nTo:\n{1}\nAnd then got parsing exception:\n{2}", xmlString, newXml, e.Message);
                    return xmlString;
                }
            }

            return doc.OuterXml;
        }

        /// <summary>
        /// Transform the <see cref="BusInformation"/> for the specified <see cref="BusAddress"/> depending on the <see cref="BusCategory"/> 
        /// this <see cref="BusInformation"/> is defined as.
        /// </summary>
        /// <param name="busAddress">
        /// Address of the bus.
        /// </param>
        /// <returns>The XML string containing the updated bus information.</returns>
        public static string CreateBusInformationXml(BusAddress busAddress)
        {
            var sw = new StringWriter(CultureInfo.InvariantCulture);
            var xtw = new XmlTextWriter(sw) { Formatting = Formatting.Indented };

            // The output root is always dtmParam:BusInformation in the DTM parameter namespace,
            // whatever the input holds.
            xtw.WriteStartElement(
                "dtmParam",
                "BusInformation",
                "x-schema:DTMParameterSchema.xml");

            // The fdt declaration is added only when the source text contains "fdt:", because
            // copied content may use that prefix.
            bool isContaining = busAddress.BusInformationXml.Contains("fdt:");

            if (isContaining)
            {
                xtw.WriteAttributeString(
                    "xmlns",
                    "fdt",
                    null,
                    "x-schema:FDTDataTypesSchema.xml");
            }

            var doc = new XmlDocument();
            doc.LoadXml(busAddress.BusInformationXml);
            XmlNamespaceManager nameSpaceManager = new XmlNamespaceManager(doc.NameTable);
            nameSpaceManager.AddNamespace("dtmParam", "x-schema:DTMParameterSchema.xml");

            // The probes run in a fixed order and stop at the first one that writes. HART
            // SlaveAddress and ProfiBus MasterSlaveBus are checked before a bare UserDefinedBus
            // root is copied as is. Moving a probe changes which form wins for input that matches
            // more than one.
            bool subElementWritten = CreateBusInformationXmlSubElementForHart(xtw, doc, nameSpaceManager);

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForProfiBus(xtw, doc, nameSpaceManager);
            }

            // Only a UserDefinedBus that is itself the first child of the document is copied here.
            // One nested deeper falls through to the protocol probes.
            if (!subElementWritten && string.Compare(doc.FirstChild.Name, "UserDefinedBus") == 0)
            {
                doc.WriteContentTo(xtw);
                subElementWritten = true;
            }

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForCip(xtw, doc, nameSpaceManager);
            }

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForProfinetIo(xtw, doc, nameSpaceManager);
            }

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForInterbus(xtw, doc, nameSpaceManager);
            }

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForFfh1(xtw, doc, nameSpaceManager);
            }

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForModbusTcp(xtw, doc, nameSpaceManager);
            }

            if (!subElementWritten)
            {
                subElementWritten = CreateBusInformationXmlSubElementForModbusSerial(xtw, doc, nameSpaceManager);
            }

            // When no probe matches, an empty BusInformation element is returned.
            xtw.WriteEndElement();
            xtw.Close();

            return sw.ToString();
        }

        /// <summary>
        /// Gets the matching protocol id string from dtm information XML.
        /// </summary>
        /// <param name="protocolID">The required/supported bus category.</param>
        /// <param name="supported">Set to <c>true</c> if supported protocol, <c>false</c> if required protocol.</param>
        /// <param name="dtmInformation">The dtm information.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// Protocol id string.
        /// </returns>
        public static string GetMatchingBusProtocolIdStringFromDtmInformationXml(Guid protocolID, bool supported, XmlNode dtmInformation, XmlNamespaceManager namespaceManager)
        {
            // The ns prefix is added to the caller's manager, so the caller must already have
            // bound fdt.
            namespaceManager.AddNamespace("ns", "x-schema:DTMProtocolsSchema.xml");

            // "//" searches the whole owning document, not only below dtmInformation.
            XmlNodeList nl = dtmInformation.SelectNodes("//fdt:BusCategory", namespaceManager);
            if (nl != null && nl.Count > 0)
            {
                foreach (XmlNode busCategoryNode in nl)
                {
                    if (busCategoryNode is XmlElement)
                    {
                        XmlNodeList conversionSupportedList = busCategoryNode.SelectNodes("fdt:CommunicationTypeEntry", namespaceManager);

                        // Only BusCategory elements with at least one CommunicationTypeEntry are
                        // checked.
                        if (conversionSupportedList != null && conversionSupportedList.Count != 0)
                        {
                            if (!supported && conversionSupportedList.Count == 0)
                            {
                                var fdt1busProtocol = Fdt1Runtime.Transformers.BusCategoryTransformer.GetBusProtocolInfo(
                                    busCategoryNode.OuterXml,
                                    BusCategory.CategoryType.Required);

                                if (protocolID != fdt1busProtocol.BusCategory.ProtocolId)
                                {
                                    continue;
                                }

                                return protocolID.GuidToString();
                            }

                            foreach (XmlNode conversionSupportedChild in conversionSupportedList)
                            {
                                var conversionSupportedChildElement =
                                    conversionSupportedChild as XmlElement;
                                if (conversionSupportedChildElement != null)
                                {
                                    string conversionSupportedValue =
                                        conversionSupportedChildElement.GetAttribute("communicationType");
                                    // An entry matches only if its communicationType agrees with
                                    // the supported flag and the protocol id transformed from the
                                    // category equals protocolID.
                                    if (supported && conversionSupportedValue == "supported")
                                    {
                                        var busProtocol =
                                            Fdt1Runtime.Transformers.BusCategoryTransformer.GetBusProtocolInfo(
                                                busCategoryNode.OuterXml,
                                                BusCategory.CategoryType.Supported);

                                        if (protocolID != busProtocol.BusCategory.ProtocolId)
                                        {
                                            continue;
                                        }

                                        return protocolID.GuidToString();
                                    }

                                    if (!supported && conversionSupportedValue == "required")
                                    {
                                        var busProtocol =
                                            Fdt1Runtime.Transformers.BusCategoryTransformer.GetBusProtocolInfo(
                                                busCategoryNode.OuterXml,
                                                BusCategory.CategoryType.Required);

                                        if (protocolID == busProtocol.BusCategory.ProtocolId)
                                        {
                                            return protocolID.GuidToString();
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // If nothing matches, protocolID is still returned in string form.
            return protocolID.GuidToString();
        }

        /// <summary>
        /// Gets the bus address for cip.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The XML user defined bus node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// an instance of <see cref="BusAddress"/> filled with content from the <paramref name="xmlUserDefinedBusNode"/>.
        /// </returns>
        internal static BusAddress GetBusAddressForCip(XmlNode xmlUserDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("cip", "x-schema:DTMCIPDataTypeSchema.xml");
            namespaceManager.AddNamespace("cippar", "x-schema:FDTCIPDTMParameterSchema.xml");
            // A CIP node is addressed by ShortIdentifier when present; otherwise
            // ExtendedIdentifier is used.
            string xpath = "cippar:CIPNode/cip:CIPNodeID/cip:ShortIdentifier";
            XmlNode xmlNode = xmlUserDefinedBusNode.SelectSingleNode(xpath, namespaceManager);

            if (xmlNode != null)
            {
                // Attribute "shortIdentifier" contains CIP node address
                string shortIdentifier = xmlNode.Attributes["shortIdentifier"].Value;
                return new BusAddress(xmlUserDefinedBusNode.OuterXml, shortIdentifier);
            }

            xpath = "cippar:CIPNode/cip:CIPNodeID/cip:ExtendedIdentifier";
            xmlNode = xmlUserDefinedBusNode.SelectSingleNode(xpath, namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            // Attribute "extendedIdentifier" contains IP address
            var ipAddress = xmlNode.Attributes["extendedIdentifier"].Value;
            return new BusAddress(xmlUserDefinedBusNode.OuterXml, ipAddress);
        }

        /// <summary>
        /// Checks for profi net.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The XML user defined bus node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// An instance of the <see cref="BusAddress"/> if the given <paramref name="xmlUserDefinedBusNode"/> contains
        /// a proper defintion, <c>null</c> otherwise.
        /// </returns>
        internal static BusAddress GetBusAddressForProfiNetIo(XmlNode xmlUserDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("pnio", "x-schema:FDTProfinetIOParameterSchema.xml");
            XmlNode xmlNode
                = xmlUserDefinedBusNode.SelectSingleNode("pnio:DeviceList/pnio:Network", namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            // All four network attributes are required and throw when absent. macAddress is
            // optional and empty.
            string stationName = xmlNode.Attributes["nameOfStation"].Value;
            string ipAddress = xmlNode.Attributes["ipAddress"].Value;
            string subnetMask = xmlNode.Attributes["ipSubnetMask"].Value;
            string gateway = xmlNode.Attributes["ipDefaultGateway"].Value;
            string macAddress = string.Empty;
            if (xmlNode.Attributes["macAddress"] != null)
            {
                macAddress = xmlNode.Attributes["macAddress"].Value;
            }

            string busAddressString = stationName + ";" + ipAddress + ";" + subnetMask + ";" + gateway + ";" + macAddress;

            return new BusAddress(xmlUserDefinedBusNode.OuterXml, busAddressString);
        }

        /// <summary>
        /// Gets the bus address for interbus.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The XML user defined bus node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// an instance of <see cref="BusAddress"/> filled with content from the <paramref name="xmlUserDefinedBusNode"/>.
        /// </returns>
        internal static BusAddress GetBusAddressForInterbus(XmlNode xmlUserDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            // The namespace URI reads "x-shema", and matching depends on it exactly as written.
            // CreateBusInformationXmlSubElementForInterbus uses the same text.
            namespaceManager.AddNamespace("interbus", "x-shema:#inlineSchema");
            XmlNode xmlNode
                = xmlUserDefinedBusNode.SelectSingleNode("interbus:Address", namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            string systemNumber = xmlNode.Attributes["systemNumber"].Value;
            string segmentNumber = xmlNode.Attributes["segmentNumber"].Value;
            string positionNumber = xmlNode.Attributes["positionNumber"].Value;

            // For example, system 1, segment 2 and position 3 give "1;2;3".
            string busAddressString = systemNumber + ";" + segmentNumber + ";" + positionNumber;

            return new BusAddress(xmlUserDefinedBusNode.OuterXml, busAddressString);
        }

        /// <summary>
        /// Gets the bus address for FF H1.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The XML bus node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>an instance of <see cref="BusAddress"/> filled with content from the <paramref name="xmlUserDefinedBusNode"/>.</returns>
        internal static BusAddress GetBusAddressForFfh1(XmlNode xmlUserDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ffh", "x-schema:FdtFFH1ManagementSchema.xml");
            // ".//" searches only below this UserDefinedBus, not the whole owning document.
            var xmlNode = xmlUserDefinedBusNode.SelectSingleNode(".//ffh:ThisNode", namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            string busAdress = xmlNode.Attributes["thisNode"].Value;

            return new BusAddress(xmlUserDefinedBusNode.OuterXml, busAdress);
        }

        /// <summary>
        /// Gets the bus address from bus information node.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>Created <see cref="BusAddress"/>.</returns>
        public static BusAddress GetBusAddressFromBusInformationNode(XmlNode node, XmlNamespaceManager namespaceManager)
        {
            // Without UserDefinedBus, a HART SlaveAddress is tried first, then a ProfiBus
            // MasterSlaveBus. The raw XML kept is that of the matched child only.
            XmlNode xmlUserDefinedBusNode = node.SelectSingleNode(
                "dtmParam:UserDefinedBus",
                namespaceManager);
            if (xmlUserDefinedBusNode == null)
            {
                var hartSlaveAddressNode = (XmlElement)node.SelectSingleNode(
                    "dtmParam:SlaveAddress",
                    namespaceManager);
                if (hartSlaveAddressNode != null)
                {
                    return new BusAddress(hartSlaveAddressNode.OuterXml, hartSlaveAddressNode.GetAttribute("slaveAddress"));
                }

                var profiBusSlaveNode = (XmlElement)node.SelectSingleNode(
                    "dtmParam:MasterSlaveBus",
                    namespaceManager);
                if (profiBusSlaveNode != null)
                {
                    return new BusAddress(profiBusSlaveNode.OuterXml, profiBusSlaveNode.GetAttribute("busAddress"));
                }

                return null;
            }

            // CIP extension added here
            BusAddress busAddress = GetBusAddressForCip(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForProfiNetIo(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForInterbus(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForFfh1(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForCanOpen(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForModbusTcp(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForModbusSerial(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForSercosIii(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForAsi(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForEtherCat(xmlUserDefinedBusNode, namespaceManager);
            if (busAddress != null)
            {
                return busAddress;
            }

            // Proprietary protocols are tried last: first a Port id, then a TCP address and port
            // joined with ':'.
            busAddress = GetBusAddressForPropietaryProtocol(xmlUserDefinedBusNode, namespaceManager, "./Port/@id");
            if (busAddress != null)
            {
                return busAddress;
            }

            busAddress = GetBusAddressForPropietaryProtocol(xmlUserDefinedBusNode, namespaceManager, "concat(./TCP/@address,':', ./TCP/@port)");
            if (busAddress != null)
            {
                return busAddress;
            }

            // An unrecognised UserDefinedBus still gives a BusAddress that holds only the raw XML.
            return new BusAddress(xmlUserDefinedBusNode.OuterXml);
        }

        private static BusAddress GetBusAddressForCanOpen(XmlNode xmlUserDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("canOpen", "x-schema:FDTCANopenParameterSchema.xml");
            XmlNode xmlNode
                = xmlUserDefinedBusNode.SelectSingleNode("canOpen:DeviceList/canOpen:NetworkManagement", namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            string canNodeID = xmlNode.Attributes["canNodeID"].Value;

            return new BusAddress(xmlUserDefinedBusNode.OuterXml, canNodeID);
        }

        private static ModbusTcpBusAddress GetBusAddressForModbusTcp(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("mod", "x-schema:FDTModbusAddressSchema.xml");
            namespaceManager.AddNamespace("mod2", "x-schema:#inlineSchema");
            XmlNode xmlNode
                = xmlUserDefinedBusNode.SelectSingleNode(
                    "mod:ModbusTCP | mod2:ModbusTCP",
                    namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            string rawXmlString = xmlUserDefinedBusNode.OuterXml;
            string address = xmlNode.Attributes["tcpAddress"].Value;
            XmlAttribute portAttribute = xmlNode.Attributes["tcpPort"];
            XmlAttribute slaveAddressAttribute = xmlNode.Attributes["slaveAddress"];
            // Port and slave address are optional and are passed on as null when absent;
            // tcpAddress is required.
            var port = portAttribute != null ? portAttribute.Value : null;
            var slaveAddress = slaveAddressAttribute != null ? slaveAddressAttribute.Value : null;

            return new ModbusTcpBusAddress(rawXmlString, address, port, slaveAddress);
        }

        private static BusAddress GetBusAddressForModbusSerial(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("mod", "x-schema:FDTModbusAddressSchema.xml");
            namespaceManager.AddNamespace("mod2", "x-schema:#inlineSchema");
            XmlNode xmlNode
                = xmlUserDefinedBusNode.SelectSingleNode(
                    "mod:ModbusSerial | mod2:ModbusSerial",
                    namespaceManager);

            if (xmlNode == null)
            {
                return null;
            }

            string rawXmlString = xmlUserDefinedBusNode.OuterXml;
            XmlAttribute slaveAddressAttribute = xmlNode.Attributes["slaveAddress"];
            var slaveAddress = slaveAddressAttribute != null ? slaveAddressAttribute.Value : null;

            return new BusAddress(rawXmlString, slaveAddress);
        }

        private static BusAddress GetBusAddressForSercosIii(XmlNode userDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("sercos", "x-schema:FDTSERCOSParameterSchema.xml");
            XmlNode xmlNode
                = userDefinedBusNode.SelectSingleNode(
                    "sercos:SercosIIIDevice/sercos:SlaveList/sercos:Slave",
                    namespaceManager);

            if (xmlNode != null)
            {
                return new BusAddress(userDefinedBusNode.OuterXml, xmlNode.Attributes["sercosAddress"].Value);
            }

            return null;
        }

        private static BusAddress GetBusAddressForAsi(XmlNode userDefinedBusNode, XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("asi", "x-schema:#inlineSchema");
            XmlNode xmlNode
                = userDefinedBusNode.SelectSingleNode("asi:Slave", namespaceManager);

            // ASI returns null instead of throwing when slaveAddress is missing.
            if (xmlNode != null && xmlNode.Attributes != null && xmlNode.Attributes["slaveAddress"] != null)
            {
                return new BusAddress(userDefinedBusNode.OuterXml, xmlNode.Attributes["slaveAddress"].Value);
            }

            return null;
        }

        /// <summary>
        /// Section 3.8.3.2.18.2 "EtherCAT" describes the format of the EtherCAT parameters.
        /// ESI file description is not part of the interface specification.
        /// </summary>
        /// <param name="userDefinedBusNode">Node of <see cref="BusInformation"/>.</param>
        /// <param name="namespaceManager">Namespace Manager to resolve namespaces.</param>
        /// <returns>
        /// The initialized <see cref="BusAddress"/>.
        /// </returns>
        private static BusAddress GetBusAddressForEtherCat(
            XmlNode userDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ecat", DtmXmlNames.NamespaceFdtSercosParameterSchema);
            XmlNode xmlNode
                = userDefinedBusNode.SelectSingleNode("ecat:EtherCAT/ecat:EtherCATDeviceIdentity", namespaceManager);

            if (xmlNode != null && xmlNode.Attributes != null && xmlNode.Attributes["fdt:busAddress"] != null)
            {
                return new BusAddress(userDefinedBusNode.OuterXml, xmlNode.Attributes["fdt:busAddress"].Value);
            }

            return null;
        }

        /// <summary>
        /// Section 3.8.3.3.2.2 "Proprietary Protocols" describes the format of parameters of proprietary protocols.
        /// This only works for fieldbusses that use an ip address and port number or an id.
        /// Examples are:
        /// - 127.0.0.1:1234
        /// - ::
        /// - id="bringup"
        /// Port number may be omitted.
        /// </summary>
        /// <param name="userDefinedBusNode">
        /// Node of <see cref="BusInformation"/>.
        /// </param>
        /// <param name="namespaceManager">
        /// Namespace Manager to resolve namespaces.
        /// </param>
        /// <param name="addressXPath">
        /// XPath to the element the busAddress should be read from (i.e. "./PortAddress/@id" or "concat(./PortAddress/@ipAddress, ':', ./PortAddress/@port)")
        /// </param>
        /// <returns>
        /// The initialized <see cref="BusAddress"/>.
        /// </returns>
        private static BusAddress GetBusAddressForPropietaryProtocol(
            XmlNode userDefinedBusNode,
            XmlNamespaceManager namespaceManager,
            string addressXPath)
        {
            var propBusNodeXPathNavigator = userDefinedBusNode.CreateNavigator();
            // Evaluate returns either a node set or a string. For the concat form, missing
            // attributes give ":", which is treated as no address below.
            object addressObject = propBusNodeXPathNavigator.Evaluate(addressXPath);

            if (addressObject == null)
            {
                return null;
            }

            if (string.Equals(":", addressObject.ToString()))
            {
                return null;
            }

            try
            {
                // For a location path, SelectSingleNode gives the attribute node, or null when it
                // is absent. For a concat expression it throws XPathException, and the evaluated
                // string is used instead.
                XmlNode busAddressNode
                    = userDefinedBusNode.SelectSingleNode(addressXPath, namespaceManager);

                if (busAddressNode == null)
                {
                    return null;
                }

                return new BusAddress(userDefinedBusNode.OuterXml, busAddressNode.Value);
            }
            catch (XPathException)
            {
                return new BusAddress(userDefinedBusNode.OuterXml, addressObject.ToString());
            }
        }

        [SuppressMessage(
            "Microsoft.Usage",
            "CA2202:Do not dispose objects multiple times",
            Justification = "Is correctly handled as description say.")]
        private static BusCategory[] GetBusProtocols(
            string xmlProtocols,
            bool supported)
        {
            // Only categories whose CommunicationType equals the requested kind are kept; the
            // transformer's order is preserved.
            BusCategory.CategoryType expectedCategory = supported ? BusCategory.CategoryType.Supported : BusCategory.CategoryType.Required;
            var infos = Fdt1Runtime.Transformers.BusCategoryTransformer.GetBusProtocolInfos(xmlProtocols);

            return infos.Select(info => info.BusCategory)
                .Where(category => category.CommunicationType == expectedCategory)
                .ToArray();
        }

        /// <summary>
        /// Creates the bus information XML sub element for Hart.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>true if the created sub element was successfull, false if not.</returns>
        private static bool CreateBusInformationXmlSubElementForHart(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            var hartSlaveAddressNode = xmlNode.SelectSingleNode("//dtmParam:SlaveAddress", namespaceManager);
            if (hartSlaveAddressNode == null)
            {
                return false;
            }

            // Only the slaveAddress attribute is written again, into a fresh SlaveAddress element
            // in the DTM parameter namespace; any other content is dropped.
            string slaveAddress = hartSlaveAddressNode.Attributes["slaveAddress"].Value;
            xmlWriter.WriteStartElement("SlaveAddress", "x-schema:DTMParameterSchema.xml");
            xmlWriter.WriteAttributeString("slaveAddress", slaveAddress);
            xmlWriter.WriteEndElement();

            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for profi bus.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>true if the created sub element was successfull, false if not.</returns>
        private static bool CreateBusInformationXmlSubElementForProfiBus(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            var masterSlaveNode = xmlNode.SelectSingleNode("//dtmParam:MasterSlaveBus", namespaceManager);
            if (masterSlaveNode == null)
            {
                return false;
            }

            // The whole source document content is copied as is, not only the matched node.
            xmlNode.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for CIP.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>true if the created sub element was successfull, false if not.</returns>
        private static bool CreateBusInformationXmlSubElementForCip(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("cipDtmParam", "x-schema:FDTCIPDTMParameterSchema.xml");
            namespaceManager.AddNamespace("cip", "x-schema:DTMCIPDataTypeSchema.xml");
            XmlNode cipNode = xmlNode.SelectSingleNode("//cipDtmParam:CIPNode", namespaceManager);
            if (cipNode == null)
            {
                return false;
            }

            xmlNode.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for Modbus over TCP.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// true if the created sub element was successfull, false if not.
        /// </returns>
        private static bool CreateBusInformationXmlSubElementForModbusTcp(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("mb", "x-schema:FDTModbusAddressSchema.xml");
            // Modbus elements are accepted in either the Modbus address schema or the inline
            // schema namespace.
            namespaceManager.AddNamespace("mbInline", "x-schema:#inlineSchema");
            XmlNode modbusNode = xmlNode.SelectSingleNode("//mb:ModbusTCP | //mbInline:ModbusTCP", namespaceManager);
            if (modbusNode == null)
            {
                return false;
            }

            xmlNode.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for Modbus over serial.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// true if the created sub element was successfull, false if not.
        /// </returns>
        private static bool CreateBusInformationXmlSubElementForModbusSerial(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("mb", "x-schema:FDTModbusAddressSchema.xml");
            namespaceManager.AddNamespace("mbInline", "x-schema:#inlineSchema");
            XmlNode modbusNode = xmlNode.SelectSingleNode("//mb:ModbusSerial | //mbInline:ModbusSerial", namespaceManager);
            if (modbusNode == null)
            {
                return false;
            }

            xmlNode.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for Profinet I/O.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>true if the created sub element was successfull, false if not.</returns>
        private static bool CreateBusInformationXmlSubElementForProfinetIo(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("pnio", "x-schema:FDTProfinetIOParameterSchema.xml");
            XmlNode profinetIoNode = xmlNode.SelectSingleNode("//pnio:DeviceList/pnio:Network", namespaceManager);
            if (profinetIoNode == null)
            {
                return false;
            }

            xmlNode.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for Interbus.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>true if the created sub element was successfull, false if not.</returns>
        private static bool CreateBusInformationXmlSubElementForInterbus(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("interbus", "x-shema:#inlineSchema");
            XmlNode interbusNode = xmlNode.SelectSingleNode("//interbus:Address", namespaceManager);
            if (interbusNode == null)
            {
                return false;
            }

            xmlNode.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Creates the bus information XML sub element for FF H1.
        /// </summary>
        /// <param name="xmlWriter">The XML writer.</param>
        /// <param name="xmlNode">The XML node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>
        /// true if the created sub element was successfull, false if not.
        /// </returns>
        private static bool CreateBusInformationXmlSubElementForFfh1(
            XmlWriter xmlWriter,
            XmlNode xmlNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace(
                "ffh",
                "x-schema:FdtFFH1ManagementSchema.xml");
            XmlNode ffh1Node = xmlNode.SelectSingleNode("//ffh:ThisNode", namespaceManager);
            if (ffh1Node == null)
            {
                return false;
            }

            // in contrast to other BusInformation subelements, FDT describes that the UserDefinedBus element 
            // (including namespace) has to be included in BusInformation
            xmlWriter.WriteStartElement("UserDefinedBus", "x-schema:DTMParameterSchema.xml");

            // Five ParentNode steps lead from ThisNode up to the UserDefinedBus element. This
            // depends on that exact nesting depth; a different depth picks a wrong ancestor or
            // throws on null.
            XmlNode userDefinedBusNode = ffh1Node.ParentNode.ParentNode.ParentNode.ParentNode.ParentNode;

            var xmlDoc = new XmlDocument();
            // The node is imported into a separate document so that WriteContentTo writes only
            // that subtree, not the rest of the source.
            XmlNode userDefinedBusNodeCopy = xmlDoc.ImportNode(userDefinedBusNode, true);
            xmlDoc.AppendChild(userDefinedBusNodeCopy);
            userDefinedBusNodeCopy.WriteContentTo(xmlWriter);
            xmlWriter.WriteEndElement();

            return true;
        }

        /// <summary>
        /// Gets the mandatory attribute value.
        /// </summary>
        /// <param name="xmlAttributes">The XML attributes.</param>
        /// <param name="attributeName">Name of the attribute.</param>
        /// <param name="exceptionMessage">The exception message.</param>
        /// <param name="parameterName">Name of the parameter.</param>
        /// <returns>
        /// value of the found attribute.
        /// </returns>
        private static string GetMandatoryAttributeValue(
            XmlAttributeCollection xmlAttributes,
            string attributeName,
            string exceptionMessage,
            string parameterName)
        {
            XmlAttribute attribute = xmlAttributes[attributeName];
            if (attribute == null)
            {
                // exceptionMessage is a format string whose {0} receives the attribute name.
                string exceptionString = string.Format(
                    CultureInfo.InvariantCulture,
                    exceptionMessage,
                    attributeName);
                throw new ArgumentException(exceptionString, parameterName);
            }

            return attribute.Value;
        }

        /// <summary>
        /// Sorts the XML elements.
        /// </summary>
        /// <param name="document">The document.</param>
        private static void SortXml(XmlDocument document)
        {
            SortXml(document.DocumentElement);
        }

        /// <summary>
        /// Sorts the XML elements.
        /// </summary>
        /// <param name="xmlNode">The XML node.</param>
        private static void SortXml(XmlNode xmlNode)
        {
            SortAttributes(xmlNode.Attributes);
            SortElements(xmlNode);

            foreach (XmlNode childNode in xmlNode.ChildNodes)
            {
                SortXml(childNode);
            }
        }

        /// <summary>
        /// Sorts the attributes.
        /// </summary>
        /// <param name="attribCol">The attribute collection.</param>
        private static void SortAttributes(XmlAttributeCollection attribCol)
        {
            if (attribCol == null)
            {
                return;
            }

            // This is a bubble sort that repeats passes until nothing moves. Names are compared
            // with OrdinalIgnoreCase, so "B" and "a" sort as "a", "B".
            bool didWeSortSomething = true;

            while (didWeSortSomething)
            {
                didWeSortSomething = false;
                for (int i = 1; i < attribCol.Count; i++)
                {
                    if (string.Compare(attribCol[i].Name, attribCol[i - 1].Name, StringComparison.OrdinalIgnoreCase) < 0)
                    {
                        // InsertBefore moves the attribute that already exists inside the
                        // collection, so no copy is made.
                        attribCol.InsertBefore(attribCol[i], attribCol[i - 1]);
                        didWeSortSomething = true;
                    }
                }
            }
        }

        /// <summary>
        /// Sorts the elements.
        /// </summary>
        /// <param name="node">The node.</param>
        private static void SortElements(XmlNode node)
        {
            bool didWeSortSomething = true;

            while (didWeSortSomething)
            {
                didWeSortSomething = false;
                for (int i = 1; i < node.ChildNodes.Count; i++)
                {
                    if (string.Compare(node.ChildNodes[i].Name, node.ChildNodes[i - 1].Name, StringComparison.OrdinalIgnoreCase) < 0)
                    {
                        // All child nodes are sorted by Name, including text and comment nodes
                        // ("#text", "#comment").
                        node.InsertBefore(node.ChildNodes[i], node.ChildNodes[i - 1]);
                        didWeSortSomething = true;
                    }
                }
            }
        }

        /// <summary>
        /// Renames the node.
        /// </summary>
        /// <param name="xmlNode">The XML node.</param>
        /// <returns>The renamed node.</returns>
        private static XmlNode RenameNode(XmlNode xmlNode)
        {
            // Non-element nodes such as text and comments are removed from the parent and do not
            // appear in the neutral form.
            if (xmlNode.NodeType != XmlNodeType.Element)
            {
                if (xmlNode.ParentNode != null)
                {
                    xmlNode.ParentNode.RemoveChild(xmlNode);
                }

                return null;
            }

            var element = (XmlElement)xmlNode;
            var newElement = xmlNode.OwnerDocument.CreateElement(xmlNode.LocalName);

            // Attributes are moved, not copied, so the old element is left empty before it is
            // replaced.
            while (element.HasAttributes)
            {
                newElement.SetAttributeNode(element.RemoveAttributeNode(element.Attributes[0]));
            }

            while (element.HasChildNodes)
            {
                // Each recursive call takes FirstChild out of element, so this loop ends once all
                // children are moved or dropped.
                XmlNode newChild = RenameNode(element.FirstChild);
                if (newChild != null)
                {
                    newElement.AppendChild(newChild);
                }
            }

            if (element.ParentNode != null)
            {
                // The renamed element takes the old one's place, so the caller sees it at the same
                // position until it moves it.
                element.ParentNode.ReplaceChild(newElement, element);
            }

            return newElement;
        }

        /// <summary>
        /// Gets the category manager.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <returns>an <see cref="Fdt1Runtime.Registration.IFdtCategoryManager"/> instance.</returns>
        private static Fdt1Runtime.Registration.IFdtCategoryManager GetCategoryManager(BaseAspects baseAspects)
        {
            // The category manager comes from the IoC container each time; no instance is kept.
            return baseAspects.IocContainer.Resolve<Fdt1Runtime.Registration.IFdtCategoryManager>();
        }
    }
}
