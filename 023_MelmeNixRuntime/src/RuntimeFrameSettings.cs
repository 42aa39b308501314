/*
 * Parses an XML configuration string once and answers typed questions about it. Every getter finds
 * a node by XPath, reads its value attribute through the string GetSetting and then converts it,
 * falling back to the caller's default when the node, the attribute or a parsable value is
 * missing. The FDT XML schema path is read in the constructor and the local manifest root on first
 * use. The threading-model getters adjust the configured model to what the FDT version and
 * platform allow.
 */
namespace MelmeNix.Runtime
{
    using System;
    using System.Xml;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
    using AppDomainExtension.Configuration;

    internal class RuntimeFrameSettings
    {
        private readonly XmlDocument _settings;
        private readonly string _fdtXmlSchemaPath;
        private string _localManifestRoot;

        /// <summary>
        /// Malformed XML is reported as an ArgumentException for xmlConfiguration, with the
        /// XmlException as inner exception. Because XmlResolver is null, no external resources are
        /// fetched while loading.
        /// </summary>
        internal RuntimeFrameSettings(string xmlConfiguration)
        {
            _settings = new XmlDocument();
            _settings.XmlResolver = null;
            try
            {
                _settings.LoadXml(xmlConfiguration);
            }
            catch (XmlException e)
            {
                throw new ArgumentException(Resources.RuntimeFrameResources.ArgumentExceptionInvalidXml, "xmlConfiguration", e);
            }

            // When the FDTXMLSchemas key is absent, the schema path stays null.
            string fdtXmlSchemaPath = GetSetting(@"configuration/appSettings/directorypaths/add[@key = ""FDTXMLSchemas""]");
            if (fdtXmlSchemaPath != null)
            {
                _fdtXmlSchemaPath = fdtXmlSchemaPath;
            }
        }

        internal string FdtXmlSchemaPath { get { return _fdtXmlSchemaPath; } }

        internal string LocalManifestRoot
        {
            get
            {
                // Resolved on the first read and cached in _localManifestRoot.
                return _localManifestRoot ?? (_localManifestRoot = GetLocalManifestRoot());
            }
        }

        internal string GetSetting(string xPath, string defaultValue = null)
        {
            // Only the first node matching xPath counts. For <add key="X" value="abc"/> the result
            // is "abc"; an empty value attribute yields an empty string, not defaultValue.
            XmlNode node = _settings.SelectSingleNode(xPath);
            if (node == null)
            {
                return defaultValue;
            }

            XmlNode valueAttribute = node.SelectSingleNode("@value");
            if (valueAttribute == null)
            {
                return defaultValue;
            }

            return valueAttribute.Value;
        }


        internal bool GetSetting(string xPath, bool defaultValue)
        {
            string stringSetting = GetSetting(xPath);

            // Accepts "true" or "false" in any case, or an integer where only 1 means true: "1"
            // gives true, "0" or "2" give false, and "yes" or an empty value gives the default.
            if (!String.IsNullOrEmpty(stringSetting))
            {
                bool result;
                if (bool.TryParse(stringSetting, out result))
                {
                    return result;
                }

                int intvalue;
                if (int.TryParse(stringSetting, out intvalue))
                {
                    return (intvalue == 1);
                }
            }

            return defaultValue;
        }

        internal int GetSetting(string xPath, int defaultValue)
        {
            string stringSetting = GetSetting(xPath);
            if (String.IsNullOrEmpty(stringSetting))
            {
                return defaultValue;
            }

            int result;
            // Non-numeric or out-of-range text, such as "5s" or "99999999999", gives the default.
            if (!int.TryParse(stringSetting, out result))
            {
                return defaultValue;
            }

            return result;
        }

        internal T GetEnumSetting<T>(string xPath, T defaultValue)
            where T : struct, IConvertible, IFormattable
        {
            // The generic constraints cannot restrict T to enums, so this is checked at run time
            // and any other struct throws.
            if (!typeof(T).IsEnum)
            {
                throw new ArgumentException("T must be an enumerated type");
            }

            string stringSetting = GetSetting(xPath);
            if (String.IsNullOrEmpty(stringSetting))
            {
                return defaultValue;
            }

            try
            {
                // Parsing ignores case, so "sharedthread" matches sharedThread. Enum.Parse also
                // accepts numeric text, including numbers that name no member, while unknown names
                // fall back to the default.
                return (T)Enum.Parse(typeof(T), stringSetting, true);
            }
            catch (ArgumentException)
            {
                return defaultValue;
            }
            catch (OverflowException)
            {
                return defaultValue;
            }
        }

        internal DTMThreadingModelEnum GetFdt1ThreadingModel(DTMThreadingModelEnum defaultModel)
        {
            DTMThreadingModelEnum model = GetEnumSetting(@"configuration/appSettings/settings/add[@key = ""DTMThreadingModel""]", defaultModel);
            DTMThreadingModelEnum fittedModel = FitModelToPlatform(model);
            return fittedModel;
        }

        internal bool GetValidateDeviceTypeChanges(bool defaultValue)
        {
            return GetSetting(@"configuration/appSettings/settings/add[@key = ""ValidateDeviceTypeChanges""]", defaultValue);
        }

        internal bool GetForceShutdownFdt2SurrogateProcess(bool defaultValue)
        {
            return GetSetting(@"configuration/appSettings/settings/add[@key = ""ForceShutdownFdt2SurrogateProcessWhileNoRunningDtmInIt""]", defaultValue);
        }

        internal DTMThreadingModelEnum GetFdt2ThreadingModel(DTMThreadingModelEnum defaultModel)
        {
            DTMThreadingModelEnum model = GetEnumSetting(@"configuration/appSettings/settings/add[@key = ""FDT2DTMThreadingModel""]", defaultModel);
            // For FDT2, dtmThread is always replaced by sharedThread, whatever the platform.
            if (model == DTMThreadingModelEnum.dtmThread)
            {
                model = DTMThreadingModelEnum.sharedThread;
            }

            return model;
        }

        internal DTMThreadingModelEnum GetFdt1CatalogUpdateThreadingModel(DTMThreadingModelEnum defaultModel)
        {
            DTMThreadingModelEnum model = GetEnumSetting(@"configuration/appSettings/settings/add[@key = ""DTMCatalogUpdateThreadingModel""]", defaultModel);
            DTMThreadingModelEnum fittedModel = FitModelToPlatform(model);
            return fittedModel;
        }

        internal Fdt.Frame.TraceEventType GetFdt2TraceLevel(Fdt.Frame.TraceEventType defaultLevel)
        {
            return GetEnumSetting(@"configuration/appSettings/settings/add[@key = ""Fdt2TraceLevel""]", defaultLevel);
        }

        internal AppDomainExtensionConfiguration GetAppDomainConfiguration()
        {
            // Defaults to SingleAppDomain when the key is missing or unparsable.
            AppDomainCreationMode creationMode = GetEnumSetting(@"configuration/appSettings/settings/add[@key = ""AppDomainCreationMode""]", AppDomainCreationMode.SingleAppDomain);
            return new AppDomainExtensionConfiguration { AppDomainCreationMode = creationMode };
        }

        internal int GetDtmCloseUiRequestTimeout()
        {
            // In milliseconds: a missing or non-numeric DTMCloseGUIRequestTimeout gives 5000.
            const int DefaultTimeoutMilliseconds = 5000;
            return this.GetSetting(@"configuration/appSettings/timeouts/add[@key = ""DTMCloseGUIRequestTimeout""]", DefaultTimeoutMilliseconds);
        }

        private static DTMThreadingModelEnum FitModelToPlatform(DTMThreadingModelEnum model)
        {
            // Without the FDT1 surrogate, only dtmThread is changed, to sharedThread.
            if (EnvironmentHelper.HaveToUseFdt1Surrogate == false)
            {
                if (model == DTMThreadingModelEnum.dtmThread)
                {
                    // not possible for FDT2 on 32 bit system
                    model = DTMThreadingModelEnum.sharedThread;
                }

                return model;
            }

            // map models that are not possible for FDT1 on 64 Bit systems
            DTMThreadingModelEnum fittedModel = model;

            // With the surrogate, thread-based models become process-based: sharedThread becomes
            // sharedProcess and dtmThread becomes dtmProcessPool. Any other model passes through
            // unchanged.
            switch (model)
            {
                case DTMThreadingModelEnum.sharedThread:
                    fittedModel = DTMThreadingModelEnum.sharedProcess;
                    break;
                case DTMThreadingModelEnum.dtmThread:
                    fittedModel = DTMThreadingModelEnum.dtmProcessPool;
                    break;
            }

            return fittedModel;
        }

        private string GetLocalManifestRoot()
        {
            const string defaultLocalManifestRoot = ".\\Manifests";
            string setting = GetSetting(@"configuration/appSettings/settings/add[@key = ""LocalManifestRoot""]", defaultLocalManifestRoot);
            // A relative setting, including the default .\Manifests, is made absolute against the
            // runtime frame assembly's folder.
            string fqPath = PathService.ToAbsolute(setting, BaseFolder.RuntimeFrameAssemblyFolder);
            return fqPath;
        }
    }
}
