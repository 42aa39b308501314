using System;
using System.Xml;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A class for access to settings of the RuntimeFrame from application configuration
    /// </summary>
    public class RuntimeFrameSettings : IRuntimeFrameSettings
    {
        private readonly XmlDocument m_configuration;
        private readonly string m_fdtXmlSchemaPath;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="xmlConfiguration">
        /// An XML string with configuration settings for the RuntimeFrame. This XML has to conform to 'RuntimeFrame_configuration'
        /// </param>
        public RuntimeFrameSettings(string xmlConfiguration)
        {
            m_configuration = new XmlDocument();
            try
            {
                // Only XmlException is turned into an ArgumentException, with the parse error kept
                // as the inner exception. Any other exception from LoadXml propagates unchanged.
                m_configuration.LoadXml(xmlConfiguration);
            }
            catch (XmlException xmlException)
            {
                throw new ArgumentException(Properties.Resources.RuntimeFrameSettings_XMLCouldNotBeLoaded, "xmlConfiguration", xmlException);
            }

            // This must run after the document is loaded, because GetSetting reads
            // m_configuration. When the setting is absent, FdtXmlSchemaPath stays null.
            var fdtXmlSchemaPath = this.GetSetting("/RuntimeFrame/Fdt/XmlSchemaPath");

            if (fdtXmlSchemaPath != null)
            {
                m_fdtXmlSchemaPath = fdtXmlSchemaPath;
            }
        }

        /// <summary>
        /// The path where the DTMInfo.xsd and DTMData.xsd are stored.
        /// </summary>
        public string FdtXmlSchemaPath
        {
            get { return m_fdtXmlSchemaPath; }
        }

        /// <summary>Allows to get any setting by providing an XPath.</summary>
        /// <param name="xPath">XPath to the setting. For example: /RuntimeFrame/Fdt3/ThreadingModel</param>
        /// <param name="defaultValue">Return value if setting not found.</param>
        public string GetSetting(string xPath, string defaultValue = null)
        {
            // An XPath that is not well formed throws from SelectSingleNode and is not caught
            // here. If several nodes match, only the first in document order is used.
            XmlNode settingNode = m_configuration.SelectSingleNode(xPath);
            if (settingNode == null)
                return defaultValue;

            // The value is the attribute "value" of the node the xPath selects (<add key="..." value="..."/>). If
            // either node is missing, defaultValue is returned.
            XmlNode valueNode = settingNode.SelectSingleNode("@value");
            if (valueNode == null)
                return defaultValue;

            return valueNode.Value;
        }

        /// <summary>
        /// Allows to get any setting by providing an XPath.
        /// </summary>
        /// <param name="xPath">XPath to the setting. For example: /RuntimeFrame/Fdt3/ThreadingModel</param>
        /// <param name="defaultValue">Return value if setting not found.</param>
        public bool GetSetting(string xPath, bool defaultValue)
        {
            var value = this.GetSetting(xPath);
            // Null or empty text falls through to the default. Boolean.TryParse accepts true and
            // false in any casing, so "True" gives true.
            if (!String.IsNullOrEmpty(value))
            {
                bool boolValue;
                if (Boolean.TryParse(value, out boolValue))
                {
                    return boolValue;
                }
                // In the numeric fallback only 1 means true: "1" gives true, while "0" and "2"
                // both give false. Any other text, such as "yes", returns defaultValue.
                int intValue;
                if (Int32.TryParse(value, out intValue))
                {
                    return intValue == 1;
                }
            }
            return defaultValue;
        }

        /// <summary>
        /// Allows to get any setting by providing an XPath.
        /// </summary>
        /// <param name="xPath">XPath to the setting. For example: /RuntimeFrame/Fdt3/ThreadingModel</param>
        /// <param name="defaultValue">Return value if setting not found.</param>
        public int GetSetting(string xPath, int defaultValue)
        {
            string value = this.GetSetting(xPath);
            if (String.IsNullOrEmpty(value))
                return defaultValue;

            int intValue;
            // Text that is not an integer or lies outside Int32, such as "5s" or "3000000000",
            // returns defaultValue instead of throwing.
            if (!Int32.TryParse(value, out intValue))
                return defaultValue;

            return intValue;
        }

        /// <summary>
        /// Allows to get any Enum setting by providing an XPath.
        /// </summary>
        /// <param name="xPath">XPath to the setting. For example: /RuntimeFrame/Fdt3/ThreadingModel</param>
        /// <param name="defaultValue">Return value if setting not found.</param>
        public T GetEnumSetting<T>(string xPath, T defaultValue) where T : struct,
                                                                    IConvertible,
                                                                    IFormattable
        {
            // This check runs before the lookup, so a non-enum T throws even when the setting is
            // absent.
            if (!typeof (T).IsEnum)
            {
                throw new ArgumentException("Type is not an enum"); // Constraint of generic type parameters prevent from static testing for this during compile time
            }

            string value = GetSetting(xPath);
            if (String.IsNullOrEmpty(value))
                return defaultValue;
            try
            {
                // Parsing ignores case and also accepts numeric text. A number is returned as it
                // is, even if it names no member of T.
                return (T) Enum.Parse(typeof (T), value, true);
            }
            catch (ArgumentException)
            {
                // An unknown name ends up here and yields the default.
                return defaultValue;
            }
            catch (OverflowException)
            {
                // A number too large for the enum's underlying type ends up here and yields the
                // default.
                return defaultValue;
            }
        }

        /// <summary>Gets a value indicating if device type changes are validated.</summary>
        /// <param name="defaultValue">Value used if not found within configuration.</param>
        /// <returns>The device type change validity.</returns>
        public bool GetValidateDeviceTypeChanges(bool defaultValue)
        {
            // XPath matching is case-sensitive, so the configuration element must be spelled
            // ValidateDevicetypeChanges, with a lowercase t.
            return GetSetting("/RuntimeFrame/GlobalSettings/ValidateDevicetypeChanges", defaultValue);
        }

        /// <summary>
        /// Gets a value Indicating if BT202 surrogate process forced to shutdown after close of the communication.
        /// </summary>
        /// <param name="defaultValue">Value used if not found within configuration.</param>
        /// <returns>Value Indicating if BT202 surrogate process forced to shutdown after close of the communication.</returns>
        public bool GetForceShutdownFdt2SurrogateProcess(bool defaultValue)
        {
            return GetSetting("/RuntimeFrame/Fdt2/ForceShutdownFdt2SurrogateProcess", defaultValue);
        }

        /// <summary>
        /// Gets the threading model to be used when creating an surrogate process containing the FDT 2.0 DTM
        /// </summary>
        /// <param name="defaultModel">
        /// The threading model to be used when none is configured
        /// </param>
        /// <returns>The threading model configured</returns>
        public DTMThreadingModelEnum GetFdt2ThreadingModel(DTMThreadingModelEnum defaultModel)
        {
            return GetEnumSetting("/RuntimeFrame/Fdt2/ThreadingModel", defaultModel);
        }

        /// <summary>
        /// Gets the threading model to be used when creating an surrogate process containing the FDT 3.0 DTM
        /// </summary>
        /// <param name="defaultModel">
        /// The threading model to be used when none is configured
        /// </param>
        /// <returns>The threading model configured</returns>
        public DTMThreadingModelEnum GetFdt3ThreadingModel(DTMThreadingModelEnum defaultModel)
        {
            return GetEnumSetting("/RuntimeFrame/Fdt3/ThreadingModel", defaultModel);
        }

        /// <summary>
        /// Gets the timeout in ms to wait for the DTM to close it's open UI function requests after a CloseUiFunctionRequest is send
        /// </summary>
        /// <returns>The timeout in ms</returns>
        public int GetDtmCloseUiRequestTimeout()
        {
            // This falls back to 5000 ms, that is 5 seconds, when the setting is absent or not an
            // integer.
            return GetSetting("/RuntimeFrame/Fdt3/DtmCloseUiRequestTimeout", 5000);
        }
    }
}
