using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;
using Fdt.Dtm;

namespace MelmeNix.Runtime.Persistence.Version310.Internal
{
    [Serializable]
    public class HelpInfo
    {
        private string _label;
        private string _fileUrl;
        private string _parameters;
        private string _help;
        private string _lcId;

        /// <summary> Private constructor </summary>
        private HelpInfo(string label, string fileUrl, string parameters, string help, string lcId)
        {
            Label = label;
            FileUrl = fileUrl;
            Parameters = parameters;
            Help = help;
            LCID = lcId;
        }

        /// <summary>
        /// Label or title of the help information
        /// </summary>
        public string Label { get { return _label; } private set { _label = value; } }

        /// <summary>
        /// Resource locator of the associated help data, this locator identifies document
        /// containing further information about the device and hosted device specification items
        /// </summary>
        public string FileUrl { get { return _fileUrl; } private set { _fileUrl = value; } }

        /// <summary>
        /// Context parameters (internal or FDT system dependent) that should be provided with the help file
        /// e.g. HelpPath as context parameter should point to the help file system root directory
        /// </summary>
        public string Parameters { get { return _parameters; } private set { _parameters = value; } }

        /// <summary>
        /// The help id provides a mechanisam to spezify an identifier for help information.
        /// </summary>
        public string Help { get { return _help; } private set { _help = value; } }

        /// <summary>
        /// Language identifier (Microsoft DCOM style: e.g. '0x409' for EN US language setting)
        /// </summary>
        public string LCID { get { return _lcId; } private set { _lcId = value; } }

        /// <summary>
        /// Gets all help information from specified topology
        /// </summary>
        /// <param name="typeInfo">Path to the topology file which references a help system</param>
        /// <returns>All available help infos, see cref="HelpInfo"</returns>
        /// <remarks>
        /// The specified topology can be any type of topology (device, protocol/addressmodel, communication/modem/compounts, etc.)
        /// Due to the fact that each topology can reference a help system/help information
        /// </remarks>
        public static HelpInfo[] GetHelpInfos(TypeInfo typeInfo)
        {
            if (typeInfo is null)
                throw new ArgumentNullException("typeInfo");

            List<HelpInfo> helpInfos = new List<HelpInfo>();


            if (typeInfo.Documents != null)
            {
                foreach (var document in typeInfo.Documents)
                {

                    // -> this is a helpfile - delivered from a topology 
                    // -> as context parameter a path to help system root
                    // -> and as help-id the help topic is specified
                    if (document.Classification == Document.DocumentClassification.DeviceHelp)
                    {
                        string lang = document.Language != null ? document.Language.ToString() : string.Empty;
                        string help = document.Help ?? string.Empty;

                        HelpInfo helpInfo = new HelpInfo(document.Label, document.PathOrUrl.OriginalString,
                            string.Empty, help, lang);

                        helpInfos.Add(helpInfo);
                    }
                }
            }


            return helpInfos.ToArray();
        }


        /// <summary>
        /// Gets all help information from specified topology
        /// </summary>
        /// <param name="xml">XML with the CommutationChannel description.</param>
        /// <returns>All available help infos, see cref="HelpInfo"</returns>
        /// <remarks>
        /// The specified topology can be any type of topology (device, protocol/addressmodel, communication/modem/compounts, etc.)
        /// Due to the fact that each topology can reference a help system/help information
        /// </remarks>
        public static HelpInfo[] GetHelpInfos(string xml, DtmCategory type)
        {

            List<HelpInfo> helpInfos = new List<HelpInfo>();

            XmlDocument xmlDoc = DescriptionXmlReader.CreateDocument(xml, type);

            XmlNamespaceManager xmlNSManager = new XmlNamespaceManager(xmlDoc.NameTable);
            xmlNSManager.AddNamespace("dd", "http://www.hartcomm.org/EDDML");

            XmlNodeList helpInfosList = xmlDoc.SelectNodes("//dd:HelpInfos | //HelpInfos", xmlNSManager);

            const string declarationName = "Declaration";
            const string originName = "Origin";
            const string helpReferenceName = "HelpTopicReference";

            if(helpInfosList!=null && helpInfosList.Count> 0)
            {
                foreach (XmlNode helpInfo in helpInfosList)
                {
                    
                    XmlAttribute a = helpInfo.Attributes["HelpForType"];
                    if (a == null || "Device" != a.Value)
                        continue;
                    
                    a = helpInfo.Attributes["LanguageCodePage"];
                    string lang = a != null ? a.Value : string.Empty;
                    
                    a = helpInfo.Attributes["Device"];
                    string label = a != null ? a.Value : string.Empty;

                    a = helpInfo.Attributes["Notification"];
                    string notification = a != null ? a.Value : string.Empty;

                    // Search for Declaration Reference, choose this as default
                    XmlNode helpNode = helpInfo.SelectSingleNode("dd:" + declarationName + "/dd:" + helpReferenceName, xmlNSManager);
                    string refName = helpReferenceName;

                    // If no Declaration Reference is found, search for Origin reference
                    if (helpNode == null)
                    {
                        helpNode = helpInfo.SelectSingleNode("dd:" + originName + "/dd:" + helpReferenceName, xmlNSManager);
                    }

                    // If no Origin reference is found, search for Help with deprecated reference name
                    if (helpNode == null)
                    {
                        helpNode = helpInfo.SelectSingleNode("dd:" + originName + "/dd:Help", xmlNSManager);
                        refName = "Help";
                    }

                    if (helpNode != null)
                    {
                        XmlAttributeCollection attributes = helpNode.Attributes;

                        a = attributes[refName];
                        string helpReference = a != null ? a.Value : string.Empty;

                        a = attributes["HelpId"];
                        string helpId = a != null ? a.Value : string.Empty;

                        if (lang.Length > 0 && helpReference.Length > 0)
                        {
                            HelpInfo info = new HelpInfo(label, helpReference, notification, helpId, lang);
                            helpInfos.Add(info);
                        }
                    }
                    
                }// helpInfosList
            } // if


            return helpInfos.ToArray();

        }



        /// <summary>
        /// Displays the label of the HelpInfo
        /// </summary>
        /// <returns>The label of the help information</returns>
        public override string ToString()
        {
            return Label;
        }

        /// <summary>
        /// Initializes help actions, the decission if a html file, a compiled html dokument (chm) or an office document
        /// should be opened is based up on the characteristics of the file url
        /// </summary>
        public void Run()
        {
            try
            {
                StringBuilder arguments = new StringBuilder();

                if (!string.IsNullOrEmpty(Parameters))
                {
                    arguments.Append(Parameters);
                }

                System.Diagnostics.ProcessStartInfo startInfo = new System.Diagnostics.ProcessStartInfo(FileUrl, arguments.ToString())
                {
                    UseShellExecute = true
                };
                System.Diagnostics.Process.Start(startInfo);
            }
            catch
            {
            }
        }

        /// <summary>
        /// Creates an event handler for menu help file links (User should have access to help information using
        /// this approach, e.g. from outside the callback to FDT).
        /// </summary>
        /// <param name="sender">an callback instance for UInterface Connect</param>
        /// <param name="e">the event arguments (epmpty for HelpInfo callback)</param>
        public void HandleEvent(object sender, EventArgs e)
        {
            Run();
        }
    }
}
