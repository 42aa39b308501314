using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml;
using System.Xml.XPath;
using Fdt.Dtm;

using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.Runtime.Utilities.Fdt1
{
    /// <summary>
    /// Class that provides functions to generate the FDT XML parameter
    /// </summary>
    public static class XmlFunctions
    {
        #region general

                /// <summary>
        /// Creates an XML string with with the current operation phase for instantiation of FdtOperationPhase within the function methods.
        /// </summary>
        /// <param name="operationPhase">The operation phase that is going to be set on the FdtOperationPhase instance.</param>
        /// <returns>An XML string with with the current operation phase.</returns>
        public static string CreateFdtOperationPhaseXml(OperationPhaseEnum operationPhase)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

            // The declaration is written raw, so the writer does not check it. The setting must
            // hold a complete XML declaration.
            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);
            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_Utilities);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            // The operation phase is written as the value of an attribute whose name comes from
            // settings, using the enum member name.
            xmlTextWriter.WriteAttributeString(Properties.Settings.Default.Xsi_NoNamespaceSchemaLocation, operationPhase.ToString());
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();
            return stringWriter.ToString();
        }

        /// <summary>
        /// Creates an XML string with with the current project name and the user information for instantiation of FdtUserInformation
        /// within the function methods.
        /// </summary>
        /// <param name="projectName">The name of the project that is going to be set on the FdtProject instance.</param>
        /// <param name="userInformation">The current user information.</param>
        /// <returns>An XML string with with the current project name and the user information.</returns>
        public static string CreateFdtUserInformationXml(string projectName, UserInformation userInformation)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);
            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_FdtUserInformation);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            xmlTextWriter.WriteStartElement("USER");
            xmlTextWriter.WriteAttributeString("ProjectName", projectName);
            xmlTextWriter.WriteAttributeString("UserName", userInformation.UserName);

            // Role mapping: None gives Supervisor with IsSupervisor true, Technician gives
            // Engineer, Instructor gives Supervisor, Stakeholder gives Technician, and Operator
            // gives Operator. Any other value keeps Technician. IsSupervisor is true only for
            // None.
            string userRoleInformation = "Technician";
            var supervisor = false;
            switch (userInformation.UserRole)
            {
                case UserRoleEnum.None:
                    supervisor = true;
                    userRoleInformation = "Supervisor";
                    break;
                case UserRoleEnum.Technician:
                    userRoleInformation = "Engineer";
                    break;
                case UserRoleEnum.Instructor:
                    userRoleInformation = "Supervisor";
                    break;
                case UserRoleEnum.Stakeholder:
                    userRoleInformation = "Technician";
                    break;
                case UserRoleEnum.Operator:
                    userRoleInformation = "Operator";
                    break;
            }
            
            xmlTextWriter.WriteAttributeString("UserRole", userRoleInformation);
            // MachineInfo is left out when it is null or empty rather than written empty.
            if (!string.IsNullOrEmpty(userInformation.MachineInfo))
            {
                xmlTextWriter.WriteAttributeString("MachineInfo", userInformation.MachineInfo);
            }

            xmlTextWriter.WriteAttributeString("IsSupervisor", supervisor ? "true" : "false");
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();
            return stringWriter.ToString();
        }

        /// <summary>
        /// Creates an XML string for instantiation of the FDTEnvironmentInformation class
        /// within the function methods.
        /// </summary>
        /// <param name="fdtVersion">The FDT version.</param>
        /// <returns>The FDT environment information XML string.</returns>
        public static string CreateDtmEnvironmentInformationXml(FDTVersion fdtVersion)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);
            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_FdtEnvironmentInformation);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            xmlTextWriter.WriteAttributeString("xmlns", "devcat", null, Properties.Settings.Default.Namespace_Fdt2DeviceData);
            xmlTextWriter.WriteAttributeString("xmlns", "fdtEnvInfo", null, Properties.Settings.Default.Namespace_FdtEnvironmentInformation);

            xmlTextWriter.WriteStartElement("EnvInfo");

            xmlTextWriter.WriteStartElement("fdtVersion");
            // Version numbers use the invariant culture so digits never pick up local formatting.
            xmlTextWriter.WriteAttributeString("dtmMajorVersion", fdtVersion.Major.ToString(CultureInfo.InvariantCulture));
            xmlTextWriter.WriteAttributeString("dtmMinorVersion", fdtVersion.Minor.ToString(CultureInfo.InvariantCulture));
            xmlTextWriter.WriteAttributeString("dtmReleaseVersion", fdtVersion.Release.ToString(CultureInfo.InvariantCulture));
            xmlTextWriter.WriteAttributeString("dtmBuildVersion", fdtVersion.Build.ToString(CultureInfo.InvariantCulture));

            xmlTextWriter.WriteEndElement();

            xmlTextWriter.WriteEndElement();
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();
            return stringWriter.ToString();
        }

        /// <summary>
        /// Creates an XML string for instantiation of the FDTInitializationInformation class
        /// within the function methods.
        /// </summary>
        /// <param name="dtmDeviceTypeInformation">The <seealso cref="ITypeInfoProvider"/> instance.</param>
        /// <returns>The FDT environment information XML string.</returns>
        public static string CreateDtmInitXml(ITypeInfoProvider dtmDeviceTypeInformation)
        {
            // Only a CommChannelDTM takes the devcat-prefixed path and the device-initialization
            // namespace. Every other category uses the unprefixed FDT API form.
            var isDeviceType = dtmDeviceTypeInformation.DTMType == DtmCategory.CommChannelDTM;
            
            if (dtmDeviceTypeInformation is ITypeInfoProviderFdt1 typeInfoProviderFdt1)
            {
                var oXmlDocument = new XmlDocument();
                // The provider's type-info XML must parse, or LoadXml throws.
                oXmlDocument.LoadXml(typeInfoProviderFdt1.XmlDeviceTypeInfo);

                var xmlNamespaceManager = new XmlNamespaceManager(oXmlDocument.NameTable);
                xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_FdtApi);
                xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);

                if (isDeviceType)
                {
                    xmlNamespaceManager.AddNamespace("devcat", Properties.Settings.Default.Namespace_Fdt2DeviceCategory);
                }
                var xpattern = isDeviceType
                    ? "FDT/devcat:CatalogData/devcat:DeviceTypeInfo"
                    : "FDT/CatalogData/DeviceTypeInfo";

                // If the pattern finds nothing (the type info is the device type element itself, as the
                // FDT 1.2 catalog keeps it), the whole element is copied, as CreateDtmParametersXml does.
                var innerNode = (XmlElement)oXmlDocument.SelectSingleNode(xpattern, xmlNamespaceManager) ?? oXmlDocument.DocumentElement;

                var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
                var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

                xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);

                xmlTextWriter.WriteStartElement("FDT");
                xmlTextWriter.WriteAttributeString("xmlns", null, null, isDeviceType ? Properties.Settings.Default.Namespace_FdtDeviceInitialization : Properties.Settings.Default.Namespace_FdtApi);
                xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
                xmlTextWriter.WriteAttributeString("xmlns", "FDT2DeviceData", null, Properties.Settings.Default.Namespace_Fdt2DeviceData);

                if (isDeviceType)
                {
                    xmlTextWriter.WriteAttributeString("xmlns", "devcat", null, Properties.Settings.Default.Namespace_Fdt2DeviceCategory);
                }

                // The node is copied raw, including its own namespace declarations.
                xmlTextWriter.WriteRaw(innerNode.OuterXml);
                xmlTextWriter.WriteEndElement();
                xmlTextWriter.Close();
                return stringWriter.ToString();
            }

            // Providers that are not FDT1 give null rather than an exception.
            return null;
        }

        /// <summary>
        /// Creates an XML string for instantiation of the DTMDeviceTypeRequest class
        /// within the function methods.
        /// </summary>
        /// <param name="dtmDeviceTypeXml">The Device Type XML string.</param>
        /// <returns>The DTM device type request XML string.</returns>
        public static string CreateTypeRequestXml(string dtmDeviceTypeXml)
        {
            var xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(dtmDeviceTypeXml);
            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_FdtDeviceTypeRequest);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNamespaceManager.AddNamespace("devcat", Properties.Settings.Default.Namespace_Fdt2DeviceCategory);
            
            // The unprefixed form is tried first and the devcat form second. If neither matches,
            // the result is null and the raw write below throws.
            var innerNode = (XmlElement) (xmlDocument.SelectSingleNode(@"FDT/CatalogData/DeviceTypeInfo", xmlNamespaceManager)
                                          ?? xmlDocument.SelectSingleNode(@"FDT/devcat:CatalogData/devcat:DeviceTypeInfo", xmlNamespaceManager));

            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };
            
            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);

            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_FdtDeviceTypeRequest);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            xmlTextWriter.WriteAttributeString("xmlns", "devcat", null, Properties.Settings.Default.Namespace_Fdt2DeviceCategory);

            xmlTextWriter.WriteRaw(innerNode.OuterXml);

            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();
            return stringWriter.ToString();
        }

        /// <summary>
        /// Creates an XML string for instantiation of the FDTFunctionCall class
        /// within the function methods.
        /// </summary>
        /// <param name="functionId">Guid of the function to be started.</param>
        /// <param name="applicationId">Optional application id</param>
        /// <param name="operationPhase">The operation phase of the FDT client.</param>
        /// <returns>The FDT function start XML string</returns>
        public static string CreateFunctionCallXml(string functionId, string applicationId, OperationPhaseEnum operationPhase)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);
            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_FunctionCall);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_Function2);
            xmlTextWriter.WriteAttributeString("xmlns", "fdtEnvInfo", null, Properties.Settings.Default.Namespace_FdtEnvironmentInformation);
            xmlTextWriter.WriteAttributeString("xmlns", "utilities", null, Properties.Settings.Default.Namespace_Utilities);

            xmlTextWriter.WriteStartElement("Must");
            xmlTextWriter.WriteAttributeString("functionId", functionId);
            xmlTextWriter.WriteAttributeString("operationPhase", operationPhase.ToString());
            if (!string.IsNullOrEmpty(applicationId))
            {
                xmlTextWriter.WriteStartElement("Parameters");
                xmlTextWriter.WriteAttributeString("appID", applicationId);
                xmlTextWriter.WriteEndElement();
            }

            xmlTextWriter.WriteEndElement();

            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();

            return stringWriter.ToString();
        }

        /// <summary>
        /// Creates an XML string for instantiation of the FDT class
        /// within the function methods.
        /// </summary>
        /// <param name="deviceData">The device data XML string.</param>
        /// <param name="storageState">The storage state of the current parameter set.</param>
        /// <param name="datasetState">Changed state of the dataset.</param>
        /// <returns>The FDT XML string containing data.</returns>
        public static string CreateDtmParametersXml(string deviceData, string storageState, string datasetState)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);
            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_Fdt1DeviceData);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            xmlTextWriter.WriteAttributeString("storageState", storageState);
            xmlTextWriter.WriteAttributeString("datasetState", datasetState);

            // The manager binds only the FDT, xsi and FDT2DeviceData prefixes, while the XPath
            // uses unprefixed steps. So it matches only elements in no namespace.
            var xmlDocument = new XmlDocument();
            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Fdt1CoreElements);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNamespaceManager.AddNamespace("FDT2DeviceData", Properties.Settings.Default.Namespace_Fdt2DeviceData);
            
            try
            {
                xmlDocument.LoadXml(deviceData);
                var innerNode = xmlDocument.SelectSingleNode("FDT/CatalogData/DeviceTypeInfo", xmlNamespaceManager);
                xmlTextWriter.WriteRaw(innerNode.OuterXml);
            }
            catch
            {
                xmlTextWriter.WriteRaw(deviceData);
            }

            xmlTextWriter.WriteStartElement("DeviceDTMInformation");
            // The Tag starts empty; SetTagInParameterXml fills it in later.
            xmlTextWriter.WriteAttributeString("Tag", string.Empty);
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();
            return stringWriter.ToString();
        }

        /// <summary>
        /// Creates an XML string for instantiation of the FDT class
        /// within the function methods.
        /// </summary>
        /// <param name="deviceData">The device data XML string.</param>
        /// <param name="storageState">The storage state of the current parameter set.</param>
        /// <param name="datasetState">Changed state of the dataset.</param>
        /// <returns>The FDT XML string containing data.</returns>
        public static string CreateBtmParametersXml(string deviceData, string storageState, string datasetState)
        {
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter) { Formatting = Formatting.Indented };

            xmlTextWriter.WriteRaw(Properties.Settings.Default.XmlDeclaration);
            xmlTextWriter.WriteStartElement("FDT");
            xmlTextWriter.WriteAttributeString("xmlns", null, null, Properties.Settings.Default.Namespace_Fdt2CommChannelData);
            xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            xmlTextWriter.WriteAttributeString("xmlns", "devcat", null, Properties.Settings.Default.Namespace_Fdt2DeviceCategory);
            xmlTextWriter.WriteAttributeString("storageState", storageState);
            xmlTextWriter.WriteAttributeString("datasetState", datasetState);

            var xmlDocument = new XmlDocument();
            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Fdt1CoreElements);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNamespaceManager.AddNamespace("FDT2DeviceData", Properties.Settings.Default.Namespace_Fdt2DeviceData);
            xmlNamespaceManager.AddNamespace("devcat", Properties.Settings.Default.Namespace_Fdt2DeviceCategory);

            try
            {
                xmlDocument.LoadXml(deviceData);
                // Same fallback as the device variant, but DeviceTypeInfo is looked up in the
                // devcat namespace.
                var innerNode = xmlDocument.SelectSingleNode("FDT/devcat:CatalogData/devcat:DeviceTypeInfo", xmlNamespaceManager);
                xmlTextWriter.WriteRaw(innerNode.OuterXml);
            }
            catch
            {
                xmlTextWriter.WriteRaw(deviceData);
            }

            xmlTextWriter.WriteStartElement("CommChannelDTMInformation");
            xmlTextWriter.WriteAttributeString("Tag", string.Empty);
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();
            return stringWriter.ToString();
        }

        #endregion // general

        #region DTM

        /// <summary>
        /// Gets the type of a DTM.
        /// </summary>
        /// <param name="progId">The ProgId that identifies a FDT component.</param>
        /// <param name="deviceTypeXml">The device type xml of an FDT component which is a indicator for a device DTM or a communication DTM.</param>
        /// <param name="baseAspects">The base aspects of the client.</param>
        /// <returns>The type of the DTM.</returns>
        public static DtmCategory GetDtmType(string progId, string deviceTypeXml,
            IBaseAspects baseAspects)
        {
            // The category checks run in order, and the first one that holds decides the result. A
            // progId in "DeviceDTM" returns DeviceDTM, and one in "FDT Project DTM" returns
            // ProjectDTM.
            var fdtCategoryManager = baseAspects.IocContainer.Resolve<IFdtCategoryManager>(true);

            if (fdtCategoryManager.IsClassOfCategory(progId, "DeviceDTM"))
            {
                return DtmCategory.DeviceDTM;
            }

            if (fdtCategoryManager.IsClassOfCategory(progId, "FDT Project DTM"))
            {
                return DtmCategory.ProjectDTM;
            }

            var supportedBusProtocolIds = GetSupportedBusProtocols(deviceTypeXml);
            // isBusDtm is false both when the list is null and when it is empty.
            var isBusDtm = supportedBusProtocolIds?.Count > 0;

            // ReSharper disable once InvertIf
            if ((!isBusDtm) && (!fdtCategoryManager.IsClassOfCategory(progId, "BusDTM")))
            {
                return DtmCategory.Device;
            }

            var requiredBusProtocolIds = GetRequiredBusProtocols(deviceTypeXml);
            // A DTM that has both supported and required protocols is a DeviceBusDTM. Supported
            // protocols only, or only the BusDTM category, gives a communication DTM.
            var isDeviceBusDtm = (requiredBusProtocolIds?.Count > 0) && isBusDtm;

            return isDeviceBusDtm ? DtmCategory.DeviceBusDTM : DtmCategory.Communication;
        }

        /// <summary>
        /// Retrieves the tag from a DTM parameter XML.
        /// According to the DTM type, communication DTM or device DTM, the correct tag value
        /// will be returned.
        /// </summary>
        /// <param name="parameterXml">The complete dtm parameter XML.</param>
        /// <param name="type">The type of the DTM.</param>
        /// <returns>The tag string.</returns>
        public static string GetTagFromParameterXml(string parameterXml, DtmCategory type)
        {
            var isCommChannelDtm = type == DtmCategory.CommChannelDTM;

            var xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(parameterXml);

            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);

            // Comm channel parameter XML uses the FDT2 comm channel namespace, and all other
            // categories the FDT1 device-data namespace. The pattern steps are unprefixed, so they
            // match only elements in no namespace.
            xmlNamespaceManager.AddNamespace("FDT", isCommChannelDtm ? Properties.Settings.Default.Namespace_Fdt2CommChannelData : Properties.Settings.Default.Namespace_Fdt1DeviceData);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);

            var xPattern = isCommChannelDtm ? "FDT/CommChannelDTMInformation" : "FDT/DeviceDTMInformation";

            var xmlElement = (XmlElement)xmlDocument.SelectSingleNode(xPattern, xmlNamespaceManager);

            // A missing information element throws a NullReferenceException. A missing Tag
            // attribute gives an empty string.
            return xmlElement.GetAttribute("Tag");
        }

        /// <summary>
        /// Sets the tag in a DTM parameter XML.
        /// According to the DTM type, communication DTM or device DTM, the correct tag value
        /// will be set.
        /// </summary>
        /// <param name="parameterXml">The complete dtm parameter XML.</param>
        /// <param name="tag">The tag string value which will be set.</param>
        /// <param name="type">The type of the DTM.</param>
        /// <returns>The new DTM parameter XML with the tag</returns>
        public static string SetTagInParameterXml(string parameterXml, string tag, DtmCategory type)
        {
            var isCommChannelDtm = type == DtmCategory.CommChannelDTM;

            var xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(parameterXml);

            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);

            xmlNamespaceManager.AddNamespace("FDT", isCommChannelDtm ? Properties.Settings.Default.Namespace_Fdt2CommChannelData : Properties.Settings.Default.Namespace_Fdt1DeviceData);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);

            var xPattern = isCommChannelDtm ? "FDT/CommChannelDTMInformation" : "FDT/DeviceDTMInformation";

            var xmlElement = (XmlElement)xmlDocument.SelectSingleNode(xPattern, xmlNamespaceManager);

            xmlElement.SetAttribute("Tag", tag);

            // InnerXml of the document includes any XML declaration, but the indentation of the
            // input is not kept.
            return xmlDocument.InnerXml;
        }

        /// <summary>
        /// Retrieves all <see cref="BusProtocol"/>s from the specified XML bus protocol collection. 
        /// </summary>
        /// <param name="protocolsXml">The fdt api bus category XML collection.</param>
        /// <returns>List of all bus protocols that belong to the bus category XML collection.</returns>
        public static IReadOnlyCollection<BusProtocol> GetBusProtocolsAs(this string protocolsXml)
        {
            return BusCategoryTransformer.GetBusProtocolInfos(protocolsXml).Select(i => Fdt3DatatypeHelper.ToBusProtocol(i.BusCategory)).ToList().AsReadOnly();
        }
        
        /// <summary>
        /// Retrieves all <see cref="BusProtocol"/>s that are supported from the specified XML bus protocol collection. 
        /// </summary>
        /// <param name="xmlProtocols">The fdt api bus category XML collection.</param>
        /// <returns>List of all bus protocols that belong to the bus category XML collection and are supported.</returns>
        public static IReadOnlyCollection<BusProtocol> GetSupportedBusProtocols(this string xmlProtocols)
        {
            return ConvertToFdt3BusProtocols(xmlProtocols, true);
        }

        /// <summary>
        /// Retrieves all <see cref="BusProtocol"/>s that are required from the specified XML bus protocol collection. 
        /// </summary>
        /// <param name="xmlProtocols">The fdt api bus category XML collection.</param>
        /// <returns>List of all bus protocols that belong to the bus category XML collection and are required.</returns>
        public static IReadOnlyCollection<BusProtocol> GetRequiredBusProtocols(this string xmlProtocols)
        {
            return ConvertToFdt3BusProtocols(xmlProtocols, false);
        }

        /// <summary>
        /// Retrieves the channel ids and the additional channel informations from a DTM parameter XML.
        /// According to the DTM type, communication DTM or device DTM, the correct parameter xml part will be parsed.
        /// </summary>
        /// <param name="parameterXml">The complete dtm parameter XML.</param>
        /// <param name="additionalChannelInfos">Returns an string array with the additional channel informations.</param>
        /// <returns>A string array containing all channel ids found in the DTM parameter XML.</returns>
        public static string[] GetChannelIdsFromParameterXml(string parameterXml, out string[] additionalChannelInfos)
        {
            var xmlDocument = new XmlDocument();
            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlDocument.LoadXml(parameterXml);
            // The same pattern is used in GetCommChannelInfosFromParameterXml and
            // GetMatchingBusAddress, so all three read the same entries.
            var xPattern = "FDT/*[(name(.) = 'ALLOW-DTMS') or (name(.) = 'DEVICE-LIST')]/Listentry";
            var nodeList = xmlDocument.SelectNodes(xPattern, xmlNamespaceManager);

            var ids = new List<string>();
            var additionalInfos = new List<string>();

            if (nodeList != null && nodeList.Count > 0)
            {
                foreach (XmlNode node in nodeList)
                {
                    // A Listentry without ChannelID throws. The two arrays stay parallel: index i
                    // in both refers to the same entry.
                    ids.Add(node.Attributes["ChannelID"].Value);
                    additionalInfos.Add(node.InnerXml);
                }
            }

            additionalChannelInfos = additionalInfos.ToArray();
            return ids.ToArray();
        }

        /// <summary>
        /// Retrieves the channel ids and the associated <see cref="BusProtocol"/>s from the DTM parameter XML.
        /// </summary>
        /// <param name="parameterXml">The complete dtm parameter XML.</param>
        /// <returns>A read only list of <see cref="CommChannelInfo"/>s found in the DTM parameter XML.</returns>
        public static IReadOnlyCollection<CommChannelInfo> GetCommChannelInfosFromParameterXml(string parameterXml)
        {
            var xmlDocument = new XmlDocument();
            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlDocument.LoadXml(parameterXml);
            var xPattern = "FDT/*[(name(.) = 'ALLOW-DTMS') or (name(.) = 'DEVICE-LIST')]/Listentry";
            var nodeList = xmlDocument.SelectNodes(xPattern, xmlNamespaceManager);

            var commChannelInfos = new List<CommChannelInfo>();

            if (nodeList != null)
            {
                foreach (XmlNode node in nodeList)
                {
                    // Listentry elements always have an attribute collection, so each entry yields
                    // one CommChannelInfo.
                    if (node.Attributes != null)
                    {
                        List<BusProtocol> protocols = null;
                        var channelId = node.Attributes["ChannelID"].Value;
                        var protocolXmlNodeList = node.SelectNodes("BusProtocol", xmlNamespaceManager);
                        // SelectNodes returns an empty list, not null, so protocols is an empty
                        // list rather than null for an entry without BusProtocol children.
                        if (protocolXmlNodeList != null)
                        {
                            protocols = new List<BusProtocol>();
                            foreach (XmlNode protocolXml in protocolXmlNodeList)
                            {
                                if (protocolXml.Attributes != null)
                                {
                                    // ProtocolId is required and must parse as a GUID.
                                    // ProtocolName defaults to an empty string.
                                    var protocolId = protocolXml.Attributes["ProtocolId"].Value;
                                    var protocolAttribute = protocolXml.Attributes["ProtocolName"];
                                    var protocolName = protocolAttribute != null
                                        ? protocolAttribute.Value
                                        : string.Empty;
                                    var protocol = new BusProtocol(new Guid(protocolId), protocolName);
                                    protocols.Add(protocol);
                                }
                            }
                        }

                        var channelInfo = new CommChannelInfo(channelId, protocols);
                        commChannelInfos.Add(channelInfo);
                    }
                }
            }

            return commChannelInfos;
        }
        #endregion // DTM

        #region DTM Catalog

        /// <summary>
        /// Gets an empty FDT API DeviceTypeInfo XML string as specified in [BTM_11500-001].
        /// </summary>
        /// <returns>An empty (meaning without child elements) FDT API DeviceTypeInfo XML string.</returns>
        public static string CreateEmptyDtmItemInfoListXml()
        {
            // The CatalogData and DeviceTypeInfo elements inherit the default device-category
            // namespace.
            return Properties.Settings.Default.XmlDeclaration +
                   "<FDT xmlns=\"" + Properties.Settings.Default.Namespace_Fdt2DeviceCategory +
                   "\" xmlns:xsi=\"" + Properties.Settings.Default.Namespace_W3_Xsi + "\">" + "<CatalogData>" +
                   "<DeviceTypeInfo />" + "</CatalogData>" + "</FDT>";
        }

        #endregion DTM Catalog

        #region DTM

        /// <summary>
        /// Gets a list of supported dataset formats from an xml-string.
        /// </summary>
        /// <param name="xmlDocument">The xml document.</param>
        /// <returns>An array of <seealso cref="DataSetFormat"/></returns>
        public static DataSetFormat[] GetSupportedDataSetFormats(this string xmlDocument)
        {
            var document = new XmlDocument();
            var xmlNamespaceManager = new XmlNamespaceManager(document.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_FdtApi);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);

            try
            {
                // Unparsable XML gives an empty array rather than an exception.
                document.LoadXml(xmlDocument);
            }
            catch
            {
                return new DataSetFormat[] { };
            }

            const string xPath = "FDT/DTMInformation/DataSetFormat/Formats/Format";
            var selection = document.SelectNodes(xPath, xmlNamespaceManager);
            if (selection == null || selection.Count == 0)
            {
                return new DataSetFormat[] { };
            }

            var formatList = new List<DataSetFormat>();

            foreach (XmlNode format in selection)
            {
                var attributes = format.Attributes;
                var idAttribute = attributes["idInfo"];
                // idInfo is required, and a missing attribute throws a NullReferenceException.
                var id = idAttribute.Value;
                var formatInfoAttribute = attributes["formatInfo"];
                var formatInfo = formatInfoAttribute == null ? string.Empty : formatInfoAttribute.Value;
                // Without supportLevel, a format is Optional.
                var supportLevel = DataSetFormat.SupportLevelEnum.Optional;

                var attribute = attributes["supportLevel"];
                if (attribute != null)
                {
                    // Parsing ignores case but throws on a value that is not an enum member name.
                    supportLevel = (DataSetFormat.SupportLevelEnum)Enum.Parse(typeof(DataSetFormat.SupportLevelEnum), attribute.Value, true);
                }

                var dataSetFormat = new DataSetFormat(id, formatInfo, supportLevel);
                formatList.Add(dataSetFormat);
            }

            return formatList.ToArray();
        }

        /// <summary>
        /// Gets the current dataset format from an xml-string.
        /// </summary>
        /// <param name="xmlDocument">The xml document.</param>
        /// <returns>An instance of <seealso cref="DataSetFormat"/></returns>
        public static DataSetFormat GetCurrentDataSetFormat(this string xmlDocument)
        {
            var document = new XmlDocument();
            var xmlNamespaceManager = new XmlNamespaceManager(document.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_FdtApi);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);

            try
            {
                document.LoadXml(xmlDocument);
            }
            catch
            {
                // Unparsable XML or a missing CurrentFormat gives null.
                return null;
            }

            const string xPath = "FDT/DTMInformation/DataSetFormat/Formats/CurrentFormat";
            var selection = document.SelectSingleNode(xPath, xmlNamespaceManager);
            if (selection == null)
            {
                return null;
            }

            var attributes = selection.Attributes;
            var idAttribute = attributes["idInfo"];
            var id = idAttribute.Value;
            var formatInfoAttribute = attributes["formatInfo"];
            var formatInfo = formatInfoAttribute == null ? string.Empty : formatInfoAttribute.Value;

            // The current format is built without a support level.
            return new DataSetFormat(id, formatInfo);
        }

        #endregion

        #region Function

        #region DTM

        /// <summary>
        /// Evaluates the Function Xml and detects the Guid of the function that is marked with the attribute 'defaultStartAction' set to 'True'.
        /// </summary>
        /// <param name="functionXml">The function xml.</param>
        /// <param name="online">Flag that determines if this should be done for the functions
        /// of the online aspect or of the offline aspect.</param>
        /// <param name="doNotDetectOptionalDefaultFunctionId">if set to <c>true</c> [do not detect optional default function id].</param>
        /// <returns>The function Guid or null if no function is marked as the default.</returns>
        public static string GetDefaultFunctionId(string functionXml, bool online, bool doNotDetectOptionalDefaultFunctionId)
        {
            // Null or empty XML means there is no default.
            if (String.IsNullOrEmpty(functionXml))
            {
                return null;
            }
        
            var xmlDocument = new XmlDocument();

            var xmlNameSpaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNameSpaceManager.AddNamespace(@"FDT", Properties.Settings.Default.Namespace_Function2);
            xmlNameSpaceManager.AddNamespace(@"xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNameSpaceManager.AddNamespace(@"fdtEnvInfo", Properties.Settings.Default.Namespace_FdtEnvironmentInformation);
            xmlDocument.LoadXml(functionXml);

            const string forcedDefaultFunctionIdStartActionFromCatalogXPath = @"FDT/StartableFunctions/DefaultFunctionId";
            var forcedDefaultFunctionIdStartActionFromCatalogNode = xmlDocument.SelectSingleNode(forcedDefaultFunctionIdStartActionFromCatalogXPath, xmlNameSpaceManager);

            // A DefaultFunctionId element decides the result on its own: its text is returned, or
            // null if it is empty. The Function elements below are not searched.
            if (forcedDefaultFunctionIdStartActionFromCatalogNode != null)
            {
                var defaultStartActionId = forcedDefaultFunctionIdStartActionFromCatalogNode.InnerText;
                if (!string.IsNullOrEmpty(defaultStartActionId))
                {
                    return defaultStartActionId;
                }

                return null;
            }

			// When optional detection is off, only the forced DefaultFunctionId above can produce
			// a result.
			if (doNotDetectOptionalDefaultFunctionId)
			{
				return null;
			}
			// Search order: a licensed main entry whose defaultStartAction matches online, then
			// any main entry with that defaultStartAction, then the first main entry that
			// qualifies by name.
			var onlineValue = online ? @"true" : @"false";
	        const string xPathPattern1 = @"FDT/StartableFunctions/Function[@useLic='true' and @isMainEntry='true' and @defaultStartAction='";
	        var xPathPattern2 = onlineValue + @"']";
            var functionElement = (XmlElement)xmlDocument.SelectSingleNode(xPathPattern1 + xPathPattern2, xmlNameSpaceManager);

            if (functionElement == null)
            {
	            const string xPathPattern3 = @"FDT/StartableFunctions/Function[@isMainEntry='true' and @defaultStartAction='";
	            xPathPattern2 = onlineValue + @"']";
                functionElement = (XmlElement)xmlDocument.SelectSingleNode(xPathPattern3 + xPathPattern2, xmlNameSpaceManager);
            }

			if (functionElement == null)
			{
				const string xPattern4 = @"FDT/StartableFunctions/Function[@isMainEntry='true']";
				var functionNodeList = xmlDocument.SelectNodes(xPattern4, xmlNameSpaceManager);
				if (functionNodeList != null && functionNodeList.Count>0)
				{
					foreach (var node in functionNodeList)
					{
						if (node is XmlElement)
						{
							functionElement = (XmlElement) node;
							// In the last fallback, an ARM-MAIN element counts only if its
							// "default" attribute is true. PARAMETERIZATION-MAIN-ENTRY always
							// counts. Any other element is reset to null, so the loop can finish
							// without a result.
							if (functionElement.Name == "ARM-MAIN")
							{
								var  attr= functionElement.GetAttributeNode("default");
								// XmlConvert.ToBoolean accepts "true", "false", "1" and "0". Any
								// other value throws.
								if (attr!= null && XmlConvert.ToBoolean(attr.Value) == true)
								  break;
							}
							if (functionElement.Name == "PARAMETERIZATION-MAIN-ENTRY")
								break;
							functionElement = null;
						}
					}
				}
			}

            if (functionElement == null)
            {
                return null;
            }

            // A function whose Availability/State text is "false" is not returned.
            if ((XmlElement)functionElement.SelectSingleNode("Availability", xmlNameSpaceManager) != null
                && functionElement.SelectSingleNode("Availability/State", xmlNameSpaceManager).InnerText == "false")
            {
                return null;
            }

            // A chosen function without a functionId attribute gives null.
            var funcIdAttribute = functionElement.GetAttributeNode("functionId");
            if (funcIdAttribute != null)
            {
                return funcIdAttribute.Value;
            }

            return null;
        }

        /// <summary>
        /// Retrieves the channel functions and hands them back to the upper layers.
        /// [BTM_11500-041]
        /// </summary>
        /// <param name="channelFunctionsXml">The channel functions xml.</param>
        /// <param name="online">if set to <c>true</c> [online].</param>
        /// <param name="xmlFunction">Returns the function XML element.</param>
        /// <param name="doNotDetectOptionalDefaultFunctionId">if set to <c>true</c> [do not detect optional default function id].</param>
        /// <returns>Returns the default functionId for channel</returns>
        public static string GetDefaultChannelFunctionId(string channelFunctionsXml, bool online, out XmlElement xmlFunction, bool doNotDetectOptionalDefaultFunctionId)
        {
            var xmlDocument = new XmlDocument();
            var xmlNameSpaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            // Channel functions use the Function3 namespace, not Function2.
            xmlNameSpaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Function3);
            xmlNameSpaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNameSpaceManager.AddNamespace("fdtEnvInfo", Properties.Settings.Default.Namespace_FdtEnvironmentInformation);
            xmlDocument.LoadXml(channelFunctionsXml);
            const string xPattern = @"FDT/StartableFunctions/DefaultFunctionId";

            var forcedDefaultFunctionIdXmlNode = xmlDocument.SelectSingleNode(xPattern, xmlNameSpaceManager);

            if (forcedDefaultFunctionIdXmlNode != null)
            {
                var defaultStartActionId = forcedDefaultFunctionIdXmlNode.InnerText;
                // An empty forced id gives null for both the result and xmlFunction.
                if (string.IsNullOrEmpty(defaultStartActionId))
                {
                    xmlFunction = null;
                    return null;
                }

                //select according to guid
                var xPathPattern1 = @"FDT/StartableFunctions/Function[@functionId='" + defaultStartActionId + @"']";

                xmlFunction = (XmlElement)xmlDocument.SelectSingleNode(xPathPattern1, xmlNameSpaceManager);
                
				if (xmlFunction == null)
				{
					xPathPattern1 = @"FDT/StartableFunctions/Function[@Guid='" + defaultStartActionId + @"']";
					xmlFunction = (XmlElement)xmlDocument.SelectSingleNode(xPathPattern1, xmlNameSpaceManager);
				}

				if (xmlFunction != null)
                {
                    return defaultStartActionId;
                }

	            return null;
			}
	        if (doNotDetectOptionalDefaultFunctionId)
	        {
		        xmlFunction = null;
		        return null;
	        }

	        var onlineValue = online ? @"true" : @"false";
            const string xPathPattern2 = @"FDT/StartableFunctions/Function[@useLic='true' and @isMainEntry='true' and @defaultStartAction='";
            var xPathPattern3 = onlineValue + @"']";
            xmlFunction = (XmlElement)xmlDocument
                .SelectSingleNode(xPathPattern2 + xPathPattern3, xmlNameSpaceManager);

			if (xmlFunction == null)
			{
				const string xPattern3 = @"FDT/StartableFunctions/Function[@isMainEntry='true' and @defaultStartAction='";
				xPathPattern3 = onlineValue + @"']";
				xmlFunction = (XmlElement)xmlDocument
					.SelectSingleNode(xPattern3 + xPathPattern3, xmlNameSpaceManager);
			}

			if (xmlFunction == null)
			{
				const string xPattern3 = @"FDT/StartableFunctions/Function[@isMainEntry='true']";
				var functionNodeList = xmlDocument.SelectNodes(xPattern3, xmlNameSpaceManager);
				if (functionNodeList != null && functionNodeList.Count>0)
				{
					// Unlike GetDefaultFunctionId, the first main-entry element is taken whatever
					// its name.
					foreach (var node in functionNodeList)
					{
						if (node is XmlElement)
						{
							xmlFunction = (XmlElement) node;
							break;
						}
					}
				}
			}

            if (xmlFunction == null)
            {
                return null;
            }

            var funcIdAttribute = xmlFunction.GetAttributeNode("functionId");
            if (funcIdAttribute != null)
            {
                return funcIdAttribute.Value;
            }
            
            return null;
        }

        #endregion

        #region FDT

        /// <summary>
        /// Retrieves the specified part of the specified channel path
        /// </summary>
        /// <param name="channelPath">The channel path like "1/0" or null.</param>
        /// <param name="part">The part after splitting which is required.</param>
        /// <returns>A string with the queried part of the channel path or null if the entered channel path is null.</returns>
        /// <exception cref="System.ArgumentException">If the channel path has less than two parts, an ArgumentException will be thrown.</exception>
        public static string RetrievePartFromChannelPath(string channelPath, int part)
        {
            // Null maps to null. Any other value needs at least one '/'. Example: "1/0" with part
            // 0 gives "1" and with part 1 gives "0". A part outside the split array throws an
            // IndexOutOfRangeException.
            if (channelPath == null)
            {
                return null;
            }

            var path = channelPath.Split('/');
            if (path.Length < 2)
            {
                // The parameter name given in the exception is "content", not "channelPath".
                throw new ArgumentException("The value for channelPath has a bad format.", "content");
            }
            return path[part];
        }

        #endregion

        #endregion

        #region Bus address

        /// <summary>
        /// Gets the bus addresses from bus information xml nodes.
        /// </summary>
        /// <param name="busInformationNodes">The information xml nodes.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>an array of <seealso cref="BusAddress" /></returns>
        public static BusAddress[] GetBusAddressesFromBusInformationNode(XmlNodeList busInformationNodes, XmlNamespaceManager namespaceManager)
        {
            // Null or empty input gives an empty array, and the caller's manager is left
            // unchanged.
            if (busInformationNodes == null || busInformationNodes.Count == 0)
            {
                return new BusAddress[0];
            }

            // This registers DeviceData on the caller's manager, and the readers add more prefixes
            // to it. The manager is changed after the call.
            namespaceManager.AddNamespace("DeviceData", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            
            var busAddresses = new List<BusAddress>();

            foreach (var oBusInformationNode in busInformationNodes)
            {
                var oBusAddress = GetBusAddressFromBusInformationNode((XmlNode)oBusInformationNode, namespaceManager);
                // Nodes that no reader recognises are left out, so the result can be shorter than
                // the input.
                if (oBusAddress != null)
                {
                    busAddresses.Add(oBusAddress);
                }
            }

            return busAddresses.ToArray();
        }

        /// <summary>
        /// Gets the bus address string from the parameter XML of the selected DTM.
        /// </summary>
        /// <param name="dtmParameterXml">The dtm parameter xml.</param>
        /// <param name="protocolId">The protocol id.</param>
        /// <returns>
        /// A String, containing the bus address for the given fieldbus.
        /// </returns>
        public static string GetMatchingBusAddress(string dtmParameterXml, Guid protocolId)
        {
            var oXmlDocument = new XmlDocument();
            oXmlDocument.LoadXml(dtmParameterXml);

            var xmlNamespaceManager = new XmlNamespaceManager(oXmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNamespaceManager.AddNamespace("DeviceData", Properties.Settings.Default.Namespace_Fdt1DeviceData);

            // name() compares the qualified name text, so only unprefixed ALLOW-DTMS or
            // DEVICE-LIST elements match. The unprefixed steps match only elements in no
            // namespace.
            var xPattern = "FDT/*[(name(.) = 'ALLOW-DTMS') or (name(.) = 'DEVICE-LIST')]/Listentry/BusProtocol/BusInformation";
            var oXmlNodeList = oXmlDocument.SelectNodes(xPattern, xmlNamespaceManager);

            foreach (
                var oBusInformationNode in
                oXmlNodeList.Cast<XmlNode>().Where(oBusInformationNode => oBusInformationNode.Attributes != null && oBusInformationNode.Attributes["xsi:type"] != null))
            {
                // xsi:type is parsed as a GUID, and a value that is not a GUID throws a
                // FormatException. Only nodes that carry the attribute are considered.
                var guid = new Guid(oBusInformationNode.Attributes["xsi:type"].Value);

                if (guid.Equals(protocolId))
                {
                    // The first BusInformation whose GUID equals protocolId wins. If no reader
                    // recognises it, the address string may be null.
                    return GetBusAddressFromBusInformationNode(oBusInformationNode, xmlNamespaceManager).BusAddressString;
                }
            }

            // The NoAddress setting is returned both when nothing matches and when there is no
            // such node.
            return Properties.Settings.Default.NoAddress;
        }

        /// <summary>
        /// Sorts the elements of a Xml document automatically in order to normalize the xml string.
        /// </summary>
        /// <param name="xmlString">The xml string to be addressed.</param>
        /// <returns>A normalized xml string.</returns>
        public static string GetNeutralFormOf(string xmlString)
        {
            // Null and empty input are returned unchanged without parsing.
            if (string.IsNullOrEmpty(xmlString))
            {
                return xmlString;
            }

            // Produces a comparison form of an XML string. Elements and attributes are sorted,
            // namespaces and non-element content are removed, the LogoSmall element is dropped,
            // and time-of-day stamps are cut out. Two documents that differ only in these respects
            // give the same string.
            var xmlDocument = new XmlDocument();

            // load the original document has to be before copying
            xmlDocument.LoadXml(xmlString);

            // Sort the document recursively
            SortDocument(xmlDocument);

            // Create a new root element with same name as old root
            var newRoot = xmlDocument.CreateElement(xmlDocument.DocumentElement.LocalName);

            // Move all attributes from old root to new root
            while (xmlDocument.DocumentElement.HasAttributes)
            {
                // Attributes are detached from the old root before being attached to the new one.
                // An attribute cannot belong to two elements at once.
                newRoot.SetAttributeNode(xmlDocument.DocumentElement.RemoveAttributeNode(xmlDocument.DocumentElement.Attributes[0]));
            }

            // Move all childs to new root without attributes
            while (xmlDocument.DocumentElement.HasChildNodes)
            {
                // ReplaceDeep detaches ChildNodes[0] on every call, so this loop ends once the old
                // root is empty. Non-element children are dropped rather than appended.
                var childNode = ReplaceDeep(xmlDocument.DocumentElement.ChildNodes[0]);
                if (childNode != null)
                {
                    newRoot.AppendChild(childNode);
                }
            }

            // Replace old root with new root in new document
            xmlDocument.RemoveChild(xmlDocument.DocumentElement);
            // The new root is appended only after the old one is removed, because a document may
            // hold just one document element.
            xmlDocument.AppendChild(newRoot);

            // Remove logo image data as they may be different
            var imageNode = xmlDocument.SelectSingleNode("FDT//LogoSmall");
            if (imageNode != null && imageNode.ParentNode != null)
            {
                imageNode.ParentNode.RemoveChild(imageNode);
            }

            // Matches a character followed by a time with fractional seconds and a zone offset.
            // Example: in "2020-01-01T10:20:30.123+01:00" the removed part is
            // "1T10:20:30.123+01:00", which leaves "2020-01-0". Inside the square brackets, '|' is
            // a literal character, not alternation.
            var t1TsPattern = @"\w[T]\d{2}[:]\d{2}[:]\d{2}\.\d{1,5}(\d+|)[-|+]\d{2}[:]\d{2}";
            var outerXml = Regex.Replace(xmlDocument.OuterXml, t1TsPattern, string.Empty);

            // Same as above for times without fractional seconds, such as "T10:20:30+01:00"
            // preceded by one character.
            const string tPattern = @"\w[T]\d{2}[:]\d{2}[:]\d{2}[+|-]\d{2}[:]\d{2}";

            outerXml = Regex.Replace(outerXml, tPattern, string.Empty);

            // The document is reloaded only when a stamp was removed, so the output reflects the
            // stripped text.
            if (!outerXml.Equals(xmlDocument.OuterXml))
            {
                try
                {
                    // Stripping can break the markup if a pattern hit falls inside a name or spans
                    // a tag. In that case the untouched input is returned instead of a partial
                    // result.
                    xmlDocument.LoadXml(outerXml);
                }
                catch (XmlException ex)
                {
                    Debug.WriteLine("error removing timestamps xml: [{0}] regex:[{1}] error:[{2}]", xmlString, outerXml, ex.Message);

                    // On failure the caller gets the original, unsorted string rather than an
                    // exception.
                    return xmlString;
                }
            }
            
            return xmlDocument.OuterXml;
        }

        /// <summary>
        /// Creates the bus information XML.
        /// </summary>
        /// <param name="busAddress">The bus address.</param>
        /// <returns>Bus information XML</returns>
        public static string CreateBusInformationXml(BusAddress busAddress)
        {
            // Builds a DeviceData:BusInformation element and copies into it the part of
            // busAddress.BusInformationXml that the first matching bus format accepts. The checks
            // run in a fixed order, and the first match wins.
            var stringWriter = new StringWriter(CultureInfo.InvariantCulture);
            var xmlTextWriter = new XmlTextWriter(stringWriter)
            {
                Formatting = Formatting.Indented
            };

            xmlTextWriter.WriteStartElement("DeviceData", "BusInformation", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            // This is a plain substring test on the raw XML, so the xsi declaration is added
            // whenever that text appears anywhere in it.
            if (busAddress.BusInformationXml.Contains("ModbusTcpBusInformation"))
            {
                xmlTextWriter.WriteAttributeString("xmlns", "xsi", null, Properties.Settings.Default.Namespace_W3_Xsi);
            }
            
            var xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(busAddress.BusInformationXml);
            
            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("DeviceData", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            // CIP network is checked first, then PRInterface, then a ModbusRtuBusInformation root,
            // then the DeviceData-prefixed formats. Changing the order changes which writer
            // handles input that matches more than one check.
            var anyMatch = AddChildForCipNetwork(xmlTextWriter, xmlDocument, xmlNamespaceManager);

            if (!anyMatch)
            {
                anyMatch = AddChildForPrInterface(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            
            // FirstChild is the XML declaration if the string has one, and in that case this name
            // check does not match.
            if (!anyMatch && string.Compare(xmlDocument.FirstChild.Name, "ModbusRtuBusInformation") == 0)
            {
                xmlDocument.WriteContentTo(xmlTextWriter);
                anyMatch = true;
            }

            if (!anyMatch)
            {
                anyMatch = AddChildForCipSystem(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            if (!anyMatch)
            {
                anyMatch = AppendChildForProfiIo(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            if (!anyMatch)
            {
                anyMatch = AppendChildForInterbus(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            if (!anyMatch)
            {
                anyMatch = AppendChildForFfh1(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            if (!anyMatch)
            {
                anyMatch = AppendChildForModbusTcp(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            if (!anyMatch)
            {
                anyMatch = AppendChildForModbusRtu(xmlTextWriter, xmlDocument, xmlNamespaceManager);
            }
            

            // If no format matched, the BusInformation element is still closed and returned with
            // no content.
            xmlTextWriter.WriteEndElement();
            xmlTextWriter.Close();

            return stringWriter.ToString();
        }

        /// <summary>
        /// Looks up the specified bus protocol in the bus categories of the DTM information and returns its id as string.
        /// </summary>
        /// <param name="protocolID">The protocol id.</param>
        /// <param name="supported">if set to <c>true</c> the supported protocols are checked, otherwise the required ones.</param>
        /// <param name="dtmInformation">The DTM information node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>The string form of the protocol id.</returns>
        public static string GetMatchingBusProtocolIdStringFromDtmInformationXml(Guid protocolID, bool supported, XmlNode dtmInformation, XmlNamespaceManager namespaceManager)
        {
            // FDT is bound to the core-elements namespace on the caller's manager, and this
            // replaces any earlier FDT binding there.
            namespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Fdt1CoreElements);
            var busCategoryNodes = dtmInformation.SelectNodes("FDT:BusCategory", namespaceManager);
            if (busCategoryNodes != null && busCategoryNodes.Count > 0)
            {
                foreach (XmlNode busCategoryNode in busCategoryNodes)
                {
                    if (!(busCategoryNode is XmlElement))
                    {
                        continue;
                    }

                    var busProtocolNodes = busCategoryNode.SelectNodes("FDT:BusProtocol", namespaceManager);
                    if (busProtocolNodes == null || busProtocolNodes.Count == 0)
                    {
                        continue;
                    }

                    foreach (var busProtocolNode in busProtocolNodes)
                    {
                        var busProtocolElement = busProtocolNode as XmlElement;
                        if (busProtocolElement == null)
                        {
                            continue;
                        }

                        // Only "supported" and "required" are acted on. Any other
                        // communicationType is skipped.
                        var communicationType = busProtocolElement.GetAttribute("communicationType");
                        if (supported && communicationType == "supported")
                        {
                            // The whole BusCategory element is passed to the transformer, not the
                            // single protocol element.
                            var supportedProtocolInfo = BusCategoryTransformer.GetBusProtocolInfo(busCategoryNode.OuterXml, Fdt.BusCategory.CategoryType.Supported);
                            if (protocolID == supportedProtocolInfo.BusCategory.ProtocolId)
                            {
                                return GuidConverter.GuidToString(protocolID);
                            }

                            continue;
                        }

                        if (!supported && communicationType == "required")
                        {
                            var requiredProtocolInfo = BusCategoryTransformer.GetBusProtocolInfo(busCategoryNode.OuterXml, Fdt.BusCategory.CategoryType.Required);
                            if (protocolID == requiredProtocolInfo.BusCategory.ProtocolId)
                            {
                                return GuidConverter.GuidToString(protocolID);
                            }
                        }
                    }
                }
            }

            // Every path returns the string form of protocolID as formatted by GuidConverter.
            return GuidConverter.GuidToString(protocolID);
        }
        #endregion

        #region private

        /// <summary>
        /// Sorting starts at the document element, so the XML declaration and any other top-level
        /// nodes keep their place.
        /// </summary>
        private static void SortDocument(XmlDocument doc)
        {
            SortNode(doc.DocumentElement);
        }

        /// <summary>
        /// Attributes and the direct children are ordered first, then each child is sorted in turn.
        /// The recursion therefore always works on a child list that is already in its final order.
        /// </summary>
        private static void SortNode(XmlNode node)
        {
            SortAttributes(node.Attributes);
            SortChildren(node);

            // ChildNodes is a live list, but the previous line has already reordered it. Iterating
            // it here visits every child exactly once.
            foreach (var c in node.ChildNodes)
            {
                SortNode((XmlNode)c);
            }
        }

        /// <summary>
        /// This is a bubble sort by attribute name, using ordinal comparison that ignores case. Two
        /// names that differ only in case are never swapped, so their original order is kept.
        /// </summary>
        private static void SortAttributes(XmlAttributeCollection attributes)
        {
            // Only element nodes have an attribute collection. For text and other node types this
            // is null.
            if (attributes == null)
            {
                return;
            }

            // Each pass moves at least one out-of-order attribute, and the loop stops after the
            // first pass with no swap. Example: c, A, b becomes A, b, c after two passes, and a
            // third pass confirms the order.
            var itemsSwapped = true;
            while (itemsSwapped)
            {
                itemsSwapped = false;
                for (var i = 1; i < attributes.Count; i++)
                {
                    if (String.Compare(attributes[i].Name, attributes[i - 1].Name, StringComparison.OrdinalIgnoreCase) < 0)
                    {
                        // InsertBefore on an attribute collection moves the existing node rather
                        // than copying it, so the count stays the same.
                        attributes.InsertBefore(attributes[i], attributes[i - 1]);
                        itemsSwapped = true;
                    }
                }
            }
        }

        /// <summary>
        /// Children are ordered by Name with the same case-insensitive ordinal bubble sort as
        /// attributes. Text nodes are named "#text" and comments "#comment", so both sort ahead of
        /// letters.
        /// </summary>
        private static void SortChildren(XmlNode node)
        {
            var itemsSwapped = true;
            while (itemsSwapped)
            {
                itemsSwapped = false;
                for (var i = 1; i < node.ChildNodes.Count; i++)
                {
                    if (String.Compare(node.ChildNodes[i].Name, node.ChildNodes[i - 1].Name, StringComparison.OrdinalIgnoreCase) < 0)
                    {
                        // InsertBefore moves the node within the same parent. The count is
                        // unchanged and the loop index stays valid.
                        node.InsertBefore(node.ChildNodes[i], node.ChildNodes[i - 1]);
                        itemsSwapped = true;
                    }
                }
            }
        }

        /// <summary>
        /// Rebuilds an element and its whole subtree under its local name with no namespace, so
        /// prefix and namespace differences drop out of the comparison. Non-element nodes (text,
        /// comments, CDATA, whitespace) are removed, and the method returns null for them.
        /// </summary>
        private static XmlNode ReplaceDeep(XmlNode node)
        {
            if (node.NodeType != XmlNodeType.Element)
            {
                // The node has to be taken out of its parent even when it is discarded. Otherwise
                // the caller's "while HasChildNodes" loop would never end.
                if (node.ParentNode != null)
                {
                    node.ParentNode.RemoveChild(node);
                }
                return null;
            }

            var curNode = (XmlElement)node;
            // CreateElement with only a local name puts the new element in no namespace.
            var newNode = node.OwnerDocument.CreateElement(node.LocalName);

            // cut attributes from current node to newNode
            while (curNode.HasAttributes)
            {
                // RemoveAttributeNode detaches the attribute, so it can be attached to newNode
                // without an "attribute in use" error. Namespace declaration attributes are moved
                // the same way.
                newNode.SetAttributeNode(curNode.RemoveAttributeNode(curNode.Attributes[0]));
            }

            // move children until at current node at last attribute
            while (curNode.HasChildNodes)
            {
                // FirstChild is always taken because ReplaceDeep detaches it, either by removal or
                // by ReplaceChild. Each call shrinks curNode's child list by one.
                var childNode = ReplaceDeep(curNode.FirstChild);
                if (childNode != null)
                {
                    newNode.AppendChild(childNode);
                }
            }

            // if current node has parent then replace current node with new node which describes the same element like the current node
            if (curNode.ParentNode != null)
            {
                // Putting newNode in curNode's place detaches curNode's node from the tree. The
                // caller can then append the returned node elsewhere.
                curNode.ParentNode.ReplaceChild(newNode, curNode);
            }
            return newNode;
        }

        /// <summary>
        /// Gets the CIP bus address from the specified bus information node.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The bus information node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>The <see cref="BusAddress"/> or <c>null</c>.</returns>
        public static BusAddress GetBusAddressForCip(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            // A ControllerHostingSubnet connection takes precedence over a HostingSubnet one. In
            // both cases a missing MacAddress attribute throws instead of returning null.
            namespaceManager.AddNamespace("paramCip",
                Properties.Settings.Default.Namespace_Fdt1BusParameterCip);
            namespaceManager.AddNamespace("xsi",
                Properties.Settings.Default.Namespace_W3_Xsi);
            
            var xPattern = "DeviceData:ControllerHostingSubnet/paramCip:CipNetworkConnection";
            var controlHost = xmlUserDefinedBusNode.SelectSingleNode(xPattern, namespaceManager);
            if (controlHost != null)
            {
                string macAddress = controlHost.Attributes["MacAddress"].Value;
                return new BusAddress(xmlUserDefinedBusNode.OuterXml, macAddress);
            }
            
            xPattern = "DeviceData:HostingSubnet/paramCip:CipNetworkConnection";
            var host = xmlUserDefinedBusNode.SelectSingleNode(xPattern, namespaceManager);
            if (host == null)
            {
                return null;
            }
            var macAddressForHost = host.Attributes["MacAddress"].Value;
            return new BusAddress(xmlUserDefinedBusNode.OuterXml, macAddressForHost);
        }

        /// <summary>
        /// Gets the PROFINET IO bus address from the specified bus information node.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The bus information node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>The <see cref="BusAddress"/> or <c>null</c>.</returns>
        public static BusAddress GetBusAddressForProfiNetIo(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ProfiNetIo",
                Properties.Settings.Default.Namespace_Fdt1BusParameterProfiNet);

            var attachedBusInterface = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/ProfiNetIo:AttachedBusInterface", namespaceManager);
            if (attachedBusInterface == null)
            {
                return null;
            }

            // The four attributes read here are required and throw if missing.
            // SupFieldDeviceProperties is optional and becomes empty when absent.
            var notUsedString = attachedBusInterface.Attributes["noRealTimeClassUsed"].Value;
            var physicalInterface = attachedBusInterface.Attributes["ApplicationData"].Value;
            var hostName = attachedBusInterface.Attributes["HostName"].Value;
            var graphicId = attachedBusInterface.Attributes["ReferencedInterfaceGraphicID"].Value;
            var progfessNetAddress = string.Empty;

            if (attachedBusInterface.Attributes["SupFieldDeviceProperties"] != null)
            {
                progfessNetAddress = attachedBusInterface.Attributes["SupFieldDeviceProperties"].Value;
            }

            // The address is a comma-joined list in fixed order. Example: "true,eth0,host1,7," has
            // an empty last field when SupFieldDeviceProperties is absent. Commas inside values
            // are not escaped.
            var busAddress = notUsedString + "," + physicalInterface + "," + hostName + "," + graphicId + "," + progfessNetAddress;

            return new BusAddress(xmlUserDefinedBusNode.OuterXml, busAddress);
        }

        /// <summary>
        /// Gets the INTERBUS bus address from the specified bus information node.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The bus information node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>The <see cref="BusAddress"/> or <c>null</c>.</returns>
        public static BusAddress GetBusAddressForInterbus(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("InterbusCom",
                Properties.Settings.Default.Namespace_Fdt1BusParameterInterbus);

            var attachedBusInterface = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/InterbusCom:AttachedBusInterface", namespaceManager);
            if (attachedBusInterface == null)
            {
                return null;
            }

            var metaInterface = attachedBusInterface.Attributes["MetaInterface"].Value;
            var graphicId = attachedBusInterface.Attributes["ReferencedInterfaceGraphicID"].Value;
            var applicationData = attachedBusInterface.Attributes["ApplicationData"].Value;

            // Format is "MetaInterface,ReferencedInterfaceGraphicID,ApplicationData"; all three
            // attributes are required.
            var busAddress = metaInterface + "," + graphicId + "," + applicationData;

            return new BusAddress(xmlUserDefinedBusNode.OuterXml, busAddress);
        }

        /// <summary>
        /// Gets the FOUNDATION fieldbus H1 bus address from the specified bus information node.
        /// </summary>
        /// <param name="xmlUserDefinedBusNode">The bus information node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>The <see cref="BusAddress"/> or <c>null</c>.</returns>
        public static BusAddress GetBusAddressForFfh1(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("FFHandspec",
                Properties.Settings.Default.Namespace_Fdt1BusParameterFfh);

            var attachedBusInterface = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/FFHandspec:FFAttachedBusInterface", namespaceManager);

            if (attachedBusInterface == null)
            {
                return null;
            }

            // The pDTAG attribute is the whole address and is required.
            var busAddress = attachedBusInterface.Attributes["pDTAG"].Value;
            return new BusAddress(xmlUserDefinedBusNode.OuterXml, busAddress);
        }

        private static BusAddress GetBusAddressForDeviceAddress(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            // This namespace is a literal, not a setting.
            namespaceManager.AddNamespace("DeviceAddressParam",
                "http://www.fdt.example/BusParameter/DeviceAddress");

            var attachedBusInterf = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/DeviceAddressParam:AttachedBusInterface", namespaceManager);
            if (attachedBusInterf == null)
            {
                return null;
            }

            var address = attachedBusInterf.Attributes["Address"].Value;
            return new BusAddress(xmlUserDefinedBusNode.OuterXml, address);
        }

        private static ModbusTcpBusAddress GetBusAddressForModbusTcp(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            // XsiCom is registered for the Modbus RTU namespace in the same way as in the RTU
            // reader, so both readers leave the shared manager in the same state.
            namespaceManager.AddNamespace("ModbusTcpCom",
                Properties.Settings.Default.Namespace_Fdt1BusParameterModbusTcp);
            namespaceManager.AddNamespace("XsiCom",
                Properties.Settings.Default.Namespace_Fdt1BusParameterModbusRtu);

            var attachedBusInterf = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/ModbusTcpCom:ModbusTcpNetworkConnection", namespaceManager);
            if (attachedBusInterf == null)
            {
                return null;
            }
            var xmlDoc = xmlUserDefinedBusNode.OuterXml;
            // IP_Address is required. SubnetID and UnitID are optional and passed as null when
            // absent.
            var ipAddress = attachedBusInterf.Attributes["IP_Address"].Value;
            var subnetIdAttribute = attachedBusInterf.Attributes["SubnetID"];
            var unitIdAttribute = attachedBusInterf.Attributes["UnitID"];

            string subnetId = null;

            if (subnetIdAttribute != null)
            {
                subnetId = subnetIdAttribute.Value;
            }

            string unitId = null;

            if (unitIdAttribute != null)
            {
                unitId = unitIdAttribute.Value;
            }

            return new ModbusTcpBusAddress(xmlDoc, ipAddress, subnetId, unitId);
        }

        private static BusAddress GetBusAddressForModbusRtu(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ModbusTcpCom",
                Properties.Settings.Default.Namespace_Fdt1BusParameterModbusTcp);
            namespaceManager.AddNamespace("XsiCom",
                Properties.Settings.Default.Namespace_Fdt1BusParameterModbusRtu);

            var attachedBusInterf =
                xmlUserDefinedBusNode.SelectSingleNode(
                    // ReSharper disable once StringLiteralTypo
                    "DeviceData:HostingSubnet/XsiCom:AttachedBusInterface", namespaceManager);
            if (attachedBusInterf == null)
            {
                return null;
            }

            var xmlDoc = xmlUserDefinedBusNode.OuterXml;
            var unitIdAttribute = attachedBusInterf.Attributes["UnitID"];

            // A missing UnitID gives a null address string, not a null result. Because of this,
            // the later Modbus serial and PROFIBUS readers are never reached for nodes with an
            // XsiCom:AttachedBusInterface.
            var unitId = unitIdAttribute?.Value;

            return new BusAddress(xmlDoc, unitId);
        }

        private static BusAddress GetBusAddressForFieldbusPsk(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ProfiBusParam",
                Properties.Settings.Default.Namespace_Fdt1BusParameterProfiBusPsk);

            var attachedBusInterf =
                xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/ProfiBusParam:ProfibusAn",
                    namespaceManager);
            if (attachedBusInterf == null)
            {
                return null;
            }

            // Longadresse is required here. The PA reader below treats the same attribute as
            // optional.
            return new BusAddress(xmlUserDefinedBusNode.OuterXml, attachedBusInterf.Attributes["Longadresse"].Value);
        }

        private static BusAddress GetBusAddressForModbusSerial(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ModbusSerialCom",
                Properties.Settings.Default.Namespace_Fdt1BusParameterModbusRtu);

            var attachedBusInterf = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/ModbusSerialCom:ModbusSerialConnection", namespaceManager);
            // A ModbusSerialConnection without UnitID gives null, so the search continues with the
            // next reader.
            if (attachedBusInterf != null && attachedBusInterf.Attributes != null && attachedBusInterf.Attributes["UnitID"] != null)
            {
                return new BusAddress(xmlUserDefinedBusNode.OuterXml, attachedBusInterf.Attributes["UnitID"].Value);
            }

            return null;
        }

        private static BusAddress GetBusAddressForProfiBusPa(
            XmlNode xmlUserDefinedBusNode,
            XmlNamespaceManager namespaceManager)
        {
            namespaceManager.AddNamespace("ProfiBusParam",
                Properties.Settings.Default.Namespace_Fdt1BusParameterProfiBusPsk);

            var attachedBusInterf = xmlUserDefinedBusNode.SelectSingleNode("DeviceData:HostingSubnet/ProfiBusParam:ProfibusPa", namespaceManager);
            if (attachedBusInterf == null || attachedBusInterf.Attributes == null)
            {
                return null;
            }

            var longAdresse = attachedBusInterf.Attributes["Longadresse"];
            // A missing Longadresse gives null rather than an exception.
            return longAdresse != null
                ? new BusAddress(xmlUserDefinedBusNode.OuterXml, longAdresse.Value)
                : null;
        }

        /// <summary>
        /// The collection is narrowed to the categories whose CommunicationType matches the one
        /// requested. An XML string with none yields an empty collection. A device type names its
        /// protocols as BusCategory elements (busCategory, busCategoryName) with their communication
        /// types, as the catalog reads them: "supported", else (or without one) required.
        /// </summary>
        private static IReadOnlyCollection<BusProtocol>
            ConvertToFdt3BusProtocols(string xmlProtocols, bool supportedBus)
        {
            var commType = supportedBus ? Fdt.BusCategory.CategoryType.Supported : Fdt.BusCategory.CategoryType.Required;
            var deviceType = new XmlDocument();
            deviceType.LoadXml(xmlProtocols);
            var busCategories = BusCategoryTransformer.GetBusProtocolInfos(xmlProtocols)
                .Select(i => i.BusCategory)
                .Concat(deviceType.SelectNodes("//*[local-name()='BusCategory'][@busCategory]").Cast<XmlElement>()
                    .Where(bc => bc.SelectNodes("*[local-name()='CommunicationTypeEntry']/@communicationType").Cast<XmlNode>()
                        .Select(t => t.Value == "supported").DefaultIfEmpty(false).Contains(supportedBus))
                    .Select(bc => new Fdt.BusCategory(new Guid(bc.GetAttribute("busCategory")), bc.GetAttribute("busCategoryName"), commType)))
                .Where(bc => bc.CommunicationType == commType);
            return busCategories.ToBusProtocolCollection();
        }

        /// <summary>
        /// Each AddChild/AppendChild helper returns true only if it wrote something.
        /// CreateBusInformationXml stops at the first helper that returns true.
        /// </summary>
        private static bool AddChildForCipNetwork(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            // check for CipNetworkConnection
            var busAddressesNode = xmlDocument.SelectSingleNode("ControllerHostingSubnet/CipNetworkConnection", xmlNamespaceManager);
            if (busAddressesNode == null)
            {
                return false;
            }

            var unitId = busAddressesNode.Attributes["UnitID"].Value;
            // Only the UnitID attribute is copied, into a new BusAddressForHost element. A missing
            // UnitID throws a NullReferenceException.
            xmlWriter.WriteStartElement("BusAddressForHost", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            xmlWriter.WriteAttributeString("UnitID", unitId);
            xmlWriter.WriteEndElement();
            return true;
        }

        private static bool AddChildForPrInterface(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            // check for PRInterface XML -> ProfiNet
            var busAddressesNode = xmlDocument.SelectSingleNode("PRInterface", xmlNamespaceManager);

            if (busAddressesNode == null)
            {
                return false;
            }

            // WriteContentTo writes every child of the document node, including any XML
            // declaration, into the open element.
            xmlDocument.WriteContentTo(xmlWriter);
            return true;
        }

        private static bool AddChildForCipSystem(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            // These prefixes are added to the manager shared with the later helpers. Re-adding a
            // prefix in the same scope replaces its earlier URI.
            xmlNamespaceManager.AddNamespace("xsi",
                Properties.Settings.Default.Namespace_W3_Xsi);
            xmlNamespaceManager.AddNamespace("paramCip",
                Properties.Settings.Default.Namespace_Fdt1BusParameterCip);

            // CipSystemConnection has no prefix here, so it is looked up in no namespace while its
            // parent uses DeviceData.
            var busAddressesNode = xmlDocument.SelectSingleNode("DeviceData:HostingSubnet/CipSystemConnection", xmlNamespaceManager);
            if (busAddressesNode == null)
            {
                return false;               
            }

            xmlDocument.WriteContentTo(xmlWriter);
            return true;
        }

        private static bool AppendChildForProfiIo(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            xmlNamespaceManager.AddNamespace("ProfiNetIo",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterProfiNet);

            // check for AttachedBusInterface -> ProfiNetIo
            var devBusAddressesNode = xmlDocument.SelectSingleNode("DeviceData:HostingSubnet/ProfiNetIo:AttachedBusInterface", xmlNamespaceManager);
            if (devBusAddressesNode == null)
            {
                return false;
            }

            xmlDocument.WriteContentTo(xmlWriter);
            return true;
        }

        private static bool AppendChildForInterbus(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            xmlNamespaceManager.AddNamespace("InterbusCom",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterInterbus);

            // check for HostingSubnet -> AttachedBusInterface -> Interbus
            var devBusAddressesNode = xmlDocument.SelectSingleNode("DeviceData:HostingSubnet/InterbusCom:AttachedBusInterface", xmlNamespaceManager);
            if (devBusAddressesNode == null)
            {
                return false;
            }

            xmlDocument.WriteContentTo(xmlWriter);
            return true;
        }

        private static bool AppendChildForFfh1(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            xmlNamespaceManager.AddNamespace("FFHandspec",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterFfh);

            // check for AttachedBusInterface -> FFH1
            var devBusAddressesNode = xmlDocument.SelectSingleNode("DeviceData:HostingSubnet/FFHandspec:FFAttachedBusInterface", xmlNamespaceManager);
            if (devBusAddressesNode == null) 
            {
                return false;
            }

            // The FF H1 content is wrapped in an element named ModbusRtuBusInformation.
            xmlWriter.WriteStartElement("ModbusRtuBusInformation", Properties.Settings.Default.Namespace_Fdt1DeviceData);
            // Walks five levels up from the matched FFAttachedBusInterface to the node whose
            // content is copied. If the input is less than five levels deep, a null parent throws
            // a NullReferenceException.
            var busInformationNode = devBusAddressesNode.ParentNode.ParentNode.ParentNode.ParentNode.ParentNode;
            var busInformationDocument = new XmlDocument();
            // The node is imported into a new document so its content can be written without
            // touching the source document.
            var importedNode = busInformationDocument.ImportNode(busInformationNode, true);
            busInformationDocument.AppendChild(importedNode);
            importedNode.WriteContentTo(xmlWriter);
            xmlWriter.WriteEndElement();

            return true;
        }

        private static bool AppendChildForModbusTcp(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            xmlNamespaceManager.AddNamespace("ModbusTcpCom",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterModbusTcp);
            xmlNamespaceManager.AddNamespace("XsiCom",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterModbusRtu);

            // check for ModbusTcpNetworkConnection
            var devBusAddressesNode = xmlDocument.SelectSingleNode("DeviceData:HostingSubnet/ModbusTcpCom:ModbusTcpNetworkConnection", xmlNamespaceManager);
            if (devBusAddressesNode == null)
            {
                return false;
            }

            xmlDocument.WriteContentTo(xmlWriter);
            return true;
        }

        private static bool AppendChildForModbusRtu(XmlWriter xmlWriter, XmlNode xmlDocument, XmlNamespaceManager xmlNamespaceManager)
        {
            xmlNamespaceManager.AddNamespace("ModbusTcpCom",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterModbusTcp);
            xmlNamespaceManager.AddNamespace("XsiCom",
                                              Properties.Settings.Default.Namespace_Fdt1BusParameterModbusRtu);

            // check for HostingSubnet -> AttachedInterface
            var devBusAddressesNode = xmlDocument.SelectSingleNode("DeviceData:HostingSubnet/XsiCom:AttachedBusInterface", xmlNamespaceManager);
            if (devBusAddressesNode == null)
            {
                return false;
            }

            xmlDocument.WriteContentTo(xmlWriter);
            return true;
        }

        /// <summary>
        /// Gets the bus address from bus information node.
        /// </summary>
        /// <param name="node">The node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <returns>The resolved <see cref="BusAddress"/> from the given node.</returns>
        public static BusAddress GetBusAddressFromBusInformationNode(XmlNode node, XmlNamespaceManager namespaceManager)
        {
            // Order matters. A DeviceData:BusInformation child goes through the bus-specific
            // readers below. Without one, only the two generic formats are tried, and the result
            // is null if neither matches.
            var busInformationNode = node.SelectSingleNode("DeviceData:BusInformation", namespaceManager);
            if (busInformationNode == null)
            {
                // The Generic and GenericBusInformation_2_0 prefixes must already be registered by
                // the caller. An unknown prefix makes SelectSingleNode throw an XPathException.
                var genericBusInformationElement =
                    (XmlElement)node.SelectSingleNode("Generic:GenericBusInformation", namespaceManager);
                if (genericBusInformationElement != null)
                {
                    return new BusAddress(genericBusInformationElement.OuterXml, genericBusInformationElement.GetAttribute("UnitID"));
                }

                var genericBusInformationElementTwo = (XmlElement)node.SelectSingleNode("GenericBusInformation_2_0:GenericBusInformation", namespaceManager);
                if (genericBusInformationElementTwo != null)
                {
                    return new BusAddress(genericBusInformationElementTwo.OuterXml, genericBusInformationElementTwo.GetAttribute("GenericBusAddress"));
                }
                return null;
            }

            // The readers run from most to least specific, and the first non-null result wins.
            // Each reader adds its own prefixes to the shared manager.
            var address = GetBusAddressForCip(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForProfiNetIo(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForInterbus(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForFfh1(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForDeviceAddress(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForModbusTcp(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForModbusRtu(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForFieldbusPsk(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForModbusSerial(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            address = GetBusAddressForProfiBusPa(busInformationNode, namespaceManager);
            if (address != null)
            {
                return address;
            }

            // The two settings-based XPaths are the last attempts before the raw fallback.
            address = GetFormattedBusAddressForKnownBusInformationType(busInformationNode, namespaceManager, Properties.Settings.Default.XmlInstanceTypeIecNamespace);
            if (address != null)
            {
                return address;
            }

            address = GetFormattedBusAddressForKnownBusInformationType(busInformationNode, namespaceManager, Properties.Settings.Default.XmlInstanceTypeGenericNamespace);
            if (address != null)
            {
                return address;
            }

            // When no reader matches, the address is built from the raw XML only.
            return new BusAddress(busInformationNode.OuterXml);
        }

        /// <summary>
        /// Checks whether the bus address type(s) is/are contained in a bus address type specification value which
        /// is e.g. acquired by <see cref="XmlFunctions.GetChannelTypes"/>.
        /// </summary>
        /// <param name="type">An specification of possible bus address types for a certain bus protocol (<see cref="GetChannelTypes"/>).</param>
        /// <param name="channelTypes">The bus address type which has to be restricted by type.</param>
        /// <returns><c>True</c> if the specified bus address type(s) is/are contained in bus address type specification.</returns>
        public static bool IsChannelType(int type, ChannelTypes channelTypes)
        {
            // All bits of channelTypes must be set in type. Example: with type = Integer|Boolean,
            // asking for Integer gives true and asking for Integer|Omitted gives false. Asking for
            // a zero value always gives true.
            return (type & (int)channelTypes) == (int)channelTypes;
        }

        /// <summary>
        /// Retrieves the specification of possible bus address types for a certain bus protocol.
        /// The bus address types are combined to a flag value from the enumeration "BusAddressTypeEnum".
        /// The possible values of the flag value are specified by the enumeration "BusAddressTypeEnum".
        /// The method determines the possible values from the attribute "type" of the node "NumSubnetChannels"
        /// in the bus specific XML structure of the bus catalogue. 
        /// </summary>
        /// <param name="xml">The bus specific XML structure of the bus catalog.</param>
        /// <returns>
        /// Integer value that contains a flag of element with combined bus address types based on the enumeration "BusAddressTypeEnum".
        /// </returns>
        public static int GetChannelTypes(string xml)
        {
            // Null or empty XML means no channel types.
            if (string.IsNullOrEmpty(xml))
            {
                return 0;
            }

            var channelTypes = 0;

            var xmlDocument = new XmlDocument();
            xmlDocument.LoadXml(xml);

            var xmlNamespaceManager = new XmlNamespaceManager(xmlDocument.NameTable);
            xmlNamespaceManager.AddNamespace("FDT", Properties.Settings.Default.Namespace_Fdt1CoreElements);
            xmlNamespaceManager.AddNamespace("xsi", Properties.Settings.Default.Namespace_W3_Xsi);

            // The path has no prefixes, so it matches only elements in no namespace, starting at a
            // BusCategory root.
            var xPattern = "BusCategory/SupportedBusProtocolsCollection/BusProtocol/NumSubnetChannels/@type";
            var nodeList = xmlDocument.SelectNodes(xPattern, xmlNamespaceManager);

            if (nodeList != null && nodeList.Count > 0)
            {
                foreach (var node in nodeList)
                {
                    // Each recognised type value adds its flag; unknown values add nothing.
                    // Example: "xsd:boolean" and "Omitted" together give Boolean|Omitted.
                    var type = ((XmlNode)node).Value;
// ReSharper disable once StringLiteralTypo
// ReSharper disable once SwitchStatementMissingSomeCases
                    switch (type)
                    {
                        case "xsd:nonNegativeInteger":
                            channelTypes |= (int)ChannelTypes.Integer;
                            break;
                        case "Omitted":
                            channelTypes |= (int)ChannelTypes.Omitted;
                            break;
                        case "xsd:boolean":
                            channelTypes |= (int)ChannelTypes.Boolean;
                            break;
                    }
                }
            }

            return channelTypes;
        }

        /// <summary>
        /// Gets the formatted bus address for known bus information type identified by evaluating
        /// the given XPath expression on the bus information node.
        /// </summary>
        /// <param name="busInformationNode">The bus information node.</param>
        /// <param name="namespaceManager">The namespace manager.</param>
        /// <param name="busAddressXPath">The XPath expression that yields the bus address.</param>
        /// <returns>A <seealso cref="BusAddress"/> for known bus information format or <c>null</c>.</returns>
        private static BusAddress GetFormattedBusAddressForKnownBusInformationType(
            XmlNode busInformationNode,
            XmlNamespaceManager namespaceManager,
            string busAddressXPath)
        {
            // Evaluate is used first because the XPath can yield a string or number as well as
            // nodes. An empty result means this format does not apply.
            var evaluation = busInformationNode.CreateNavigator().Evaluate(busAddressXPath);
            if (evaluation == null)
            {
                return null;
            }

            // An empty node-set or empty string both compare equal to string.Empty here.
            if (string.Equals(string.Empty, evaluation.ToString()))
            {
                return null;
            }

            try
            {
                // SelectSingleNode accepts only node-set expressions. For others it throws an
                // XPathException, and the evaluated string is used as the address instead.
                var addressNode = busInformationNode.SelectSingleNode(busAddressXPath, namespaceManager);
                if (addressNode == null)
                {
                    return null;
                }

                return new BusAddress(busInformationNode.OuterXml, addressNode.Value);
            }
            catch (XPathException)
            {
                return new BusAddress(busInformationNode.OuterXml, evaluation.ToString());
            }
        }
        #endregion
    }
}
