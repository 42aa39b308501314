/*
 * Presents one module of a DTM as its own proxy, identified by ModuleID. Each time it needs the
 * module's data it parses the DTM proxy's parameter XML and selects the module's link-to element
 * with an XPath built from the ModuleID. The values under that element are channel ids, which are
 * used to pick the module's communication and process channels out of the DTM's full channel
 * lists. The function XML is cut down to the module's channel functions in the same way. The
 * channel collections and the function XML are cached on first use, while DTMParameters is parsed
 * again on every access. Failures are rethrown as RuntimeFrameException with a message that
 * carries the ModuleID.
 */
using System;
using System.Globalization;

using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Interfaces.Exceptions;
using MelmeNix.Runtime.Xml;
using MelmeNix.Runtime.Utilities;
using System.Xml;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    internal partial class InternalModuleProxy : BaseAspectsFdt1, IModuleProxy
    {
        /// <summary>
        /// Stays null until CommChannels is first read, and Dispose sets it back to null.
        /// </summary>
        private CommChannelProxyCollection commChannels;
        private ProcessChannelProxyCollection processChannels;

        /// <summary>
        /// Stores the protocol function.
        /// </summary>
        private string functionsXml;

        /// <summary>
        /// Stores the id of the module.
        /// </summary>
        private string moduleId;

        /// <summary>
        /// Stores the DTM proxy the module belongs to.
        /// </summary>
        private DtmProxyFdt1 dtmProxy;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="aspects">Referenced aspects.</param>
        /// <param name="id">ID of the calling module.</param>
        /// <param name="dtm">WIN OEM FDT declaration of a DTM master class.</param>
        public InternalModuleProxy(IBaseAspects aspects, string id, DtmProxyFdt1 dtm) : base(aspects)
        {
            this.SetModuleID(id);
            this.dtmProxy = dtm;

            // An empty string means the function XML has not been built yet, and FDTXmlFunctions
            // keeps trying to build it while the value stays empty.
            this.functionsXml = string.Empty;
        }

        ~InternalModuleProxy()
        {
            // Passing false skips GC.SuppressFinalize, because the object is already being
            // finalized.
            this.Dispose(false);
        }

        /// <summary>
        /// Manages the DTM parameters.
        /// </summary>
        public DTMParameterXml DTMParameters
        {
            get
            {
                try
                {
                    XmlDocument doc;

                    XmlNamespaceManager ns;

                    // When no element matches the module, GetLinkToElement returns null and
                    // reading OuterXml throws. That exception is caught below and rethrown with
                    // the module id in the message.
                    return new DTMParameterXml(this.GetLinkToElement(out doc, out ns).OuterXml);
                }
                catch (Exception e)
                {
                    string message = string.Format(CultureInfo.InvariantCulture,  FrameProjectResources.InternalModuleProxy002, ModuleID);
                    throw RuntimeFrameException.GetCausalException(this, message, e);
                }
            }

            set
            {
                try
                {
                    // The null check sits inside the try block, so the ArgumentNullException is
                    // also wrapped in RuntimeFrameException.
                    if (value == null)
                    {
                        throw new ArgumentNullException(Locals.LocStringFdt1.DtmContainer_InternalModuleProxy_IModuleProxy_DTMParameters_Set_Parameter_NullReferenceNotAllowed);
                    }

                    XmlDocument doc;

                    XmlNamespaceManager ns;

                    // Get the parameter root node.
                    XmlElement linkTo = this.GetLinkToElement(out doc, out ns);

                    // Load the new configuration.
                    XmlDocument fdtDoc = new XmlDocument();

                    fdtDoc.LoadXml(value.FdtXml);
                    if (fdtDoc.DocumentElement != null)
                    {
                        // ImportNode is needed because the new root belongs to fdtDoc, and
                        // ReplaceChild only accepts a node owned by the same document as linkTo.
                        XmlNode newParameter = doc.ImportNode(fdtDoc.DocumentElement, true);

                        //Ersetze den alten ParameterNode mit dem neuen ParameterNode
                        XmlNode parent = linkTo.ParentNode;
                        // A missing link-to element makes linkTo null, so this line throws and the
                        // error is wrapped below.
                        parent.ReplaceChild(newParameter, linkTo);
                        // The whole edited document is written back, so the parts for other
                        // modules are kept and only this module's element is replaced.
                        this.dtmProxy.DTMParameters = new DTMParameterXml(parent.OwnerDocument.OuterXml);
                    }
                }
                catch (Exception e)
                {
                    string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.InternalModuleProxy003, ModuleID);
                    throw RuntimeFrameException.GetCausalException(this, message, e);
                }
            }
        }

        /// <summary>
        /// Stores the GUID of the calling module.
        /// </summary>
        public string ModuleID
        {
            get { return this.moduleId; }
        }

        private void SetModuleID(string id)
        {
            this.moduleId = id;
        }

        bool IModuleProxy.HasCommChannels
        {
            get
            {
                try
                {
                    // Reading CommChannels builds and caches the collection on first use, so this
                    // check costs a full build the first time.
                    return this.CommChannels.Count() > 0;
                }
                catch (Exception e)
                {
                    string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.InternalModuleProxy004, ModuleID);
                    throw RuntimeFrameException.GetCausalException(this, message, e);
                }
            }
        }

        /// <summary>
        /// Stores the surrogate channels.
        /// </summary>
        public ICommChannelProxyList CommChannels
        {
            get
            {
                try
                {
                    // If building the collection throws, the field stays null and the next read
                    // tries again.
                    return this.commChannels ?? (this.commChannels=this.CreateCommChannels());
                }
                catch (Exception e)
                {
                    string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.InternalModuleProxy004, ModuleID);
                    throw RuntimeFrameException.GetCausalException(this, message, e);
                }
            }
        }

        /// <summary>
        /// Stores a value indicating whether the proces channels are currently available.
        /// </summary>
        public bool HasProcessChannels
        {
            get
            {
                try
                {
                    return this.ProcessChannels.Count() > 0;
                }
                catch (Exception e)
                {
                    string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.InternalModuleProxy005, ModuleID);
                    throw RuntimeFrameException.GetCausalException(this, message, e);
                }
            }
        }

        /// <summary>
        /// Stores the proces channels.
        /// </summary>
        public IProcessChannelProxyList ProcessChannels
        {
            get
            {
                try
                {
                    // The same lazy caching as CommChannels: the collection is built once, and a
                    // failed build is retried on the next read.
                    return this.processChannels ?? (this.processChannels=this.CreateProcessChannels());
                }
                catch (Exception e)
                {
                    string message = string.Format(CultureInfo.InvariantCulture, FrameProjectResources.InternalModuleProxy005, ModuleID);
                    throw RuntimeFrameException.GetCausalException(this, message, e);
                }
            }
        }

        /// <summary>
        /// Reads functions.
        /// </summary>
        public string FDTXmlFunctions
        {
            get
            {
                try
                {
                    // If no function node matches the module, functionsXml stays empty. An empty
                    // string is then returned, and the XML is parsed again on each call.
                    if (string.IsNullOrEmpty(this.functionsXml))
                    {
                        // Get DTMs protocol dependent functions
                        XmlDocument doc = new XmlDocument();
                        XmlNamespaceManager ns = new XmlNamespaceManager(doc.NameTable);
                        ns.AddNamespace(MelmeNixConstants.Fdt2StandardNamespacePrefix, MelmeNixConstants.FdtStandardNamespace);
                        ns.AddNamespace(AttributeNames.SchemaLocationAttribute, AttributeNames.XsdSchemaLocationNamespace2001);
                        ns.AddNamespace(MelmeNixConstants.FdtExtensionPrefix, MelmeNixConstants.FdtV3ChannelFunctionNamespace);
                        // Sorry but the proxy only loads in raw XML of the FDT functions.
                        var fdt14AuFunctionXml = this.dtmProxy.FDTXmlFunctions;
                        doc.LoadXml(fdt14AuFunctionXml);

                        // If this path matches nothing, parent is null and the next
                        // SelectSingleNode throws, which is then reported with the DTMProxy004
                        // message.
                        XmlNode parent = doc.SelectSingleNode(XmlConstants.XmlPathNodeFunctions, ns);

                        // The XPath is put together from a start constant, the raw ModuleID and an
                        // end constant.
                        string xxx = XmlConstants.XmlPathNodeChannelFunctions + this.ModuleID + XmlConstants.XmlPathNodeChannelFunctionsEndTag;
                        XmlNode linkedFunctions = parent.SelectSingleNode(xxx, ns);

                        if (linkedFunctions == null)
                        {
                            // The lookup then falls back to the second path constant,
                            // Fdt122XmlPathNodeChannelFunctions, with the same ModuleID and end
                            // constant.
                            xxx = XmlConstants.Fdt122XmlPathNodeChannelFunctions + this.ModuleID + XmlConstants.XmlPathNodeChannelFunctionsEndTag;
                            linkedFunctions = parent.SelectSingleNode(xxx, ns);
                        }

                        if (linkedFunctions != null)
                        {
                            // extrahiere die Functions des aktiven Moduls
                            linkedFunctions = linkedFunctions.CloneNode(true);
                            
                            if(doc.DocumentElement != null)
                            {
                                // This removes every child of parent. For example, a node holding
                                // three channel function entries ends up with only the cloned
                                // entry for this module.
                                while (parent.FirstChild != null)
                                {
                                    parent.RemoveChild(parent.FirstChild);
                                }
                            }

                            parent.AppendChild(linkedFunctions);

                            // The reduced document text is cached, so later reads return it
                            // without parsing again.
                            this.functionsXml = doc.OuterXml;
                        }
                    }

                    return this.functionsXml;
                }
                catch (Exception e)
                {
                    throw RuntimeFrameException.GetCausalException(this, FrameProjectResources.DTMProxy004, e);
                }
            }
        }

        /// <summary>
        /// ProtocolFunctions ist in Wirklichkeit ein FunktionskollektionsXML.
        /// Es sind die dem Container bekannten Funktionen des DTMs.
        /// </summary>
        public IDtmFunctionXml DTMFunctions
        {
            get
            {
                // A new wrapper is created on each read, but the XML inside it comes from the
                // cached FDTXmlFunctions value.
                return new DTMFunctionXml(this.FDTXmlFunctions);
            }
        }

        /// <summary>
        /// Creates the surrogate channels container.
        /// </summary>
        /// <returns>Collection of surrogate channels.</returns>
        private CommChannelProxyCollection CreateCommChannels()
        {
            // This is the DTM's full list of communication channels, looked up below by the
            // channel ids linked to this module.
            ICommChannelProxyList allCommChannels = this.dtmProxy.CommChannels;

            XmlDocument doc;

            XmlNamespaceManager ns;

            XmlElement linkTo = this.GetLinkToElement(out doc, out ns);
            // A missing link-to element gives an empty collection here, while the DTMParameters
            // getter throws in the same case.
            if (linkTo == null)
            {
                return new CommChannelProxyCollection();
            }

            XmlNodeList channels = linkTo.SelectNodes(XmlConstants.XmlPathValue, ns);
            if (channels == null || channels.Count == 0)
            {
                return new CommChannelProxyCollection();
            }

            CommChannelProxyCollection channelCollection = new CommChannelProxyCollection();
            foreach (XmlNode node in channels)
            {
                // node.Value is null for element nodes, so XmlPathValue has to select attribute or
                // text nodes that hold channel ids. Ids that have no matching channel are skipped.
                ICommChannelProxy currentChannel = allCommChannels[node.Value];
                if (currentChannel != null)
                {
                    channelCollection.Add(node.Value, currentChannel);
                }
            }      
                   
            return channelCollection;
        }

        private ProcessChannelProxyCollection CreateProcessChannels()
        {
            // This follows the same steps as CreateCommChannels, but works on the DTM's process
            // channels.
            IProcessChannelProxyList allProcessChannels = this.dtmProxy.ProcessChannels;

            XmlDocument doc;

            XmlNamespaceManager ns;

            XmlElement linkTo = this.GetLinkToElement(out doc, out ns);
            if (linkTo == null)
            {
                return new ProcessChannelProxyCollection();
            }

            XmlNodeList channels = linkTo.SelectNodes(XmlConstants.XmlPathValue, ns);
            if (channels == null || channels.Count == 0)
            {
                return new ProcessChannelProxyCollection();
            }

            ProcessChannelProxyCollection channelCollection = new ProcessChannelProxyCollection();
            foreach (XmlNode node in channels)
            {
                IProcessChannelProxy currentChannel = allProcessChannels[node.Value];
                if (currentChannel != null)
                {
                    channelCollection.Add(node.Value, currentChannel);
                }
            }
            return channelCollection;
        }

        private XmlElement GetLinkToElement(out XmlDocument doc, out XmlNamespaceManager ns)
        {
            // The parameter XML is fetched and parsed again on every call. doc and ns are handed
            // back so that the DTMParameters setter can edit this same document.
            string xmlParameter = this.dtmProxy.DTMParameters.FdtXml;

            doc = new XmlDocument();

            ns = new XmlNamespaceManager(doc.NameTable);
            // The prefixes used in the XPath must be mapped here, otherwise SelectSingleNode
            // throws an XPathException for an undeclared prefix.
            ns.AddNamespace(MelmeNixConstants.Fdt2StandardNamespacePrefix, MelmeNixConstants.FdtV3ChannelParameterNamespace);
            ns.AddNamespace(AttributeNames.SchemaLocationAttribute, AttributeNames.XsdSchemaLocationNamespace2001);

            doc.LoadXml(xmlParameter);

            string xPathForSingle = XmlConstants.XmlPathValueLinkTo + this.ModuleID + XmlConstants.XmlPathValueLinkToEndTag;

            // No match gives null, and casting null to XmlElement gives null; a match that is not
            // an element would throw InvalidCastException.
            return (XmlElement)doc.SelectSingleNode(xPathForSingle, ns);
        }

        /// <summary>
        /// Disposes all and clears local variables.
        /// </summary>
        /// <param name="disposing">Called from internal dispose method.</param>
        private void Dispose(bool disposing)
        {
            if (this.commChannels != null)
            {
                // Clear empties the cached collection before the reference is dropped. The next
                // channel read after this would build a new collection.
                this.commChannels.Clear();
                this.commChannels = null;
            }

            if (this.processChannels != null)
            {
                this.processChannels.Clear();
                this.processChannels = null;
            }

            // Unreference stuff and tell the garbage collector that he
            // doesn't have to call the finalizer for this object.
            this.dtmProxy = null;

            if (disposing)
            {
                // Only a call with disposing set to true tells the garbage collector to skip the
                // finalizer.
                GC.SuppressFinalize(this);
            }
        }
    }
}
