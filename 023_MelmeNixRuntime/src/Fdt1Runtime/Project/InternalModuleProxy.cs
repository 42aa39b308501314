/*
 * Exposes one module of an FDT 1.x DTM as a module proxy by cutting that module's part out of the
 * parent DTM proxy's parameter and function XML. Every parameter access reparses the parent's full
 * parameter document and finds the Module element by moduleId. A write splices the new module
 * element into that document and hands the whole document back to the parent. Channel lists are
 * built on first use from the module's ChannelReference idrefs, resolved through the parent's
 * channel lists, and cached, as is the function XML. Failures in public members are wrapped by
 * RuntimeFrameException.GetCausalException with messages naming the module.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using System.Xml;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Xml;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    internal class InternalModuleProxy : BaseAspects, IModuleProxy
    {
        #region Constructor/Destructor

        /// <summary>
        /// The finalizer runs Dispose(false), which clears the caches and the parent reference
        /// without calling SuppressFinalize.
        /// </summary>
        [SuppressMessage( "Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions." )]
        ~InternalModuleProxy()
        {
            Dispose( false );
        }

        /// <summary>
        /// _functionXml starts empty, so the first FDTXmlFunctions read builds it.
        /// </summary>
        public InternalModuleProxy( BaseAspects baseAspects, string moduleId, Fdt1DtmProxy parent )
            : base( baseAspects )
        {
            ModuleID = moduleId;
            _fdt1DtmProxy = parent;
            _functionXml = String.Empty;
        }

        #endregion

        #region IModuleProxy Members

        #region Implementation of IModuleProxy

        /// <summary>
        /// Returns the outer XML of this module's Module element. If no Module element carries this
        /// id, the read fails and surfaces as the InternalModuleProxy002 error.
        /// </summary>
        public DTMParameterXml DTMParameters
        {
            get
            {
                try
                {
                    XmlDocument parameterXml;
                    XmlNamespaceManager namespaceManager;
                    XmlElement moduleElement = GetModuleElement( out parameterXml, out namespaceManager );
                    string moduleXml = moduleElement.OuterXml;
                    return new DTMParameterXml( moduleXml );
                }
                catch ( Exception exception )
                {
                    string message = String.Format( CultureInfo.InvariantCulture, FrameProjectResources.InternalModuleProxy002,
                                                   ModuleID );
                    throw RuntimeFrameException.GetCausalException( this, message, exception );
                }
            }
            // The null check sits inside the try, so a null value also reaches the caller wrapped
            // as the InternalModuleProxy003 error, not as a bare ArgumentNullException.
            set
            {
                try
                {
                    if ( value == null )
                    {
                        throw new ArgumentNullException( "value" );
                    }

                    XmlDocument parameterXml;
                    XmlNamespaceManager namespaceManager;

                    XmlElement moduleElement = GetModuleElement( out parameterXml, out namespaceManager );

                    XmlDocument xmlModule;
                    xmlModule = new XmlDocument();
                    xmlModule.XmlResolver = null;
                    xmlModule.LoadXml( value.FdtXml );

                    if ( xmlModule.DocumentElement != null )
                    {
                        // Create a copy and import the node
                        XmlNode importedElement = parameterXml.ImportNode( xmlModule.DocumentElement, true );
                        XmlNode parentNode = moduleElement.ParentNode;
                        // Replace the original Module element
                        parentNode.ReplaceChild( importedElement, moduleElement );
                        // The whole updated document goes back to the parent, so the parent
                        // receives every module, with only this one replaced.
                        _fdt1DtmProxy.DTMParameters = new DTMParameterXml( parentNode.OwnerDocument.OuterXml );
                    }
                }
                catch ( Exception exception )
                {
                    string message = String.Format( CultureInfo.InvariantCulture,
                                                   FrameProjectResources.InternalModuleProxy003, ModuleID );
                    throw RuntimeFrameException.GetCausalException( this, message, exception );
                }
            }
        }

        public string ModuleID { get; private set; }

        bool IModuleProxy.HasCommChannels
        {
            get
            {
                try
                {
                    // Reading CommChannels builds and caches the channel list on first use.
                    return CommChannels.Count() > 0;
                }
                catch ( Exception exception )
                {
                    string message = String.Format( CultureInfo.InvariantCulture,
                                                   FrameProjectResources.InternalModuleProxy004, ModuleID );
                    throw RuntimeFrameException.GetCausalException( this, message, exception );
                }
            }
        }

        public ICommChannelProxyList CommChannels
        {
            get
            {
                try
                {
                    // The list is cached after the first build. Later changes to the parent's
                    // parameters are not reflected until Dispose clears the cache.
                    var result = _commChannelProxyCollection ?? ( _commChannelProxyCollection = CreateCommChannelProxyCollection() );

                    return result;
                }
                catch ( Exception exception )
                {
                    string message = String.Format( CultureInfo.InvariantCulture,
                                                   FrameProjectResources.InternalModuleProxy004, ModuleID );
                    throw RuntimeFrameException.GetCausalException( this, message, exception );
                }
            }
        }

        public bool HasProcessChannels
        {
            get
            {
                try
                {
                    return ProcessChannels.Count() > 0;
                }
                catch ( Exception exception )
                {
                    string message = String.Format( CultureInfo.InvariantCulture,
                                                   FrameProjectResources.InternalModuleProxy005, ModuleID );
                    throw RuntimeFrameException.GetCausalException( this, message, exception );
                }
            }
        }

        public IProcessChannelProxyList ProcessChannels
        {
            get
            {
                try
                {
                    if ( _processChannelProxyCollection == null )
                    {
                        // Built once from the module's channel references, the same way as the
                        // comm channel list.
                        _processChannelProxyCollection = CreateProcessChannelProxyCollection();
                    }

                    return _processChannelProxyCollection;
                }
                catch ( Exception exception )
                {
                    string message = String.Format( CultureInfo.InvariantCulture,
                                                   FrameProjectResources.InternalModuleProxy005, ModuleID );
                    throw RuntimeFrameException.GetCausalException( this, message, exception );
                }
            }
        }

        /// <summary>
        /// Loads the parent's function XML and keeps only this module's Functions element, or its
        /// StandardFunctions element when there is none, under the FDT root, then caches the
        /// result. When neither element exists, the empty string is returned and the lookup is
        /// repeated on the next read.
        /// </summary>
        public string FDTXmlFunctions
        {
            get
            {
                try
                {
                    if ( String.IsNullOrEmpty( _functionXml ) )
                    {
                        var document = new XmlDocument();
                        document.XmlResolver = null;
                        var xmlNamespaceManager = new XmlNamespaceManager( document.NameTable );
                        xmlNamespaceManager.AddNamespace( "ns", "x-schema:DTMFunctionsSchema.xml" );
                        xmlNamespaceManager.AddNamespace( "fdt", "x-schema:FDTDataTypesSchema.xml" );
                        xmlNamespaceManager.AddNamespace( "appId", "x-schema:FDTApplicationIdSchema.xml" );

                        string functions = _fdt1DtmProxy.FDTXmlFunctions;
                        document.LoadXml( functions );
                        XmlNode fdtNode = document.SelectSingleNode( "ns:FDT", xmlNamespaceManager );
                        // The module id is placed inside the quoted XPath literal, so the query
                        // depends on the id's exact text.
                        string xQuery = "//ns:Functions[@moduleId='" + ModuleID + "']";
                        XmlNode functionNode = fdtNode.SelectSingleNode( xQuery, xmlNamespaceManager );

                        if ( functionNode == null )
                        {
                            xQuery = "//ns:StandardFunctions[@moduleId='" + ModuleID + "']";
                            functionNode = fdtNode.SelectSingleNode( xQuery, xmlNamespaceManager );
                        }

                        if ( functionNode != null )
                        {
                            // The match is cloned first because it lies inside the root's
                            // children, which are removed just below.
                            functionNode = functionNode.CloneNode( true );
                            if ( document.DocumentElement != null )
                            {
                                // ToList takes a snapshot so that removing children does not
                                // disturb the enumeration of the live child list.
                                foreach ( XmlNode node in document.DocumentElement.ChildNodes.Cast<XmlNode>().ToList() )
                                {
                                    fdtNode.RemoveChild( node );
                                }
                            }

                            fdtNode.AppendChild( functionNode );
                            _functionXml = document.OuterXml;
                        }
                    }

                    return _functionXml;
                }
                catch ( Exception exception )
                {
                    throw RuntimeFrameException.GetCausalException( this, FrameProjectResources.DTMProxy004, exception );
                }
            } // GET
        }

        public DTMFunctionXml DTMFunctions
        {
            get
            {
                // Errors are already wrapped by FDTXmlFunctions, so this property adds no handling
                // of its own.
                var xml = new DTMFunctionXml( this.FDTXmlFunctions );
                return xml;
            }
        }
        #endregion

        #endregion

        #region Private Methods

        /// <summary>
        /// Resolves each ChannelReference idref of the module through the parent's comm channel
        /// list and keeps the ids for which it returns a proxy. A missing module or no references
        /// give an empty collection.
        /// </summary>
        private CommChannelProxyCollection CreateCommChannelProxyCollection()
        {
            ICommChannelProxyList dtmCommChannels = _fdt1DtmProxy.CommChannels;
            XmlDocument document;
            XmlNamespaceManager namespaceManager;
            XmlElement moduleElement = GetModuleElement( out document, out namespaceManager );

            if ( moduleElement == null )
            {
                return new CommChannelProxyCollection();
            }

            XmlNodeList nodeList = moduleElement.SelectNodes( ".//fdt:ChannelReference/@idref", namespaceManager );

            if ( nodeList == null || nodeList.Count == 0 )
            {
                return new CommChannelProxyCollection();
            }

            var commChannels = new CommChannelProxyCollection();

            foreach ( XmlNode node in nodeList )
            {
                ICommChannelProxy channel = dtmCommChannels[node.Value];

                if ( channel != null )
                {
                    commChannels.Add( node.Value, channel );
                }
            }

            return commChannels;
        }

        /// <summary>
        /// Uses the same idrefs as the comm channel list; this collection keeps only the ids that
        /// the parent's process channel list resolves to a non-null proxy.
        /// </summary>
        private ProcessChannelProxyCollection CreateProcessChannelProxyCollection()
        {
            var dtmProcessChannels = _fdt1DtmProxy.ProcessChannels;
            XmlDocument document;
            XmlNamespaceManager namespaceManager;
            XmlElement moduleElement = GetModuleElement( out document, out namespaceManager );

            if ( moduleElement == null )
            {
                return new ProcessChannelProxyCollection();
            }

            XmlNodeList nodeList = moduleElement.SelectNodes( ".//fdt:ChannelReference/@idref", namespaceManager );

            if ( nodeList == null || nodeList.Count == 0 )
            {
                return new ProcessChannelProxyCollection();
            }

            var processChannels = new ProcessChannelProxyCollection();

            foreach ( XmlNode node in nodeList )
            {
                IProcessChannelProxy channel = dtmProcessChannels[node.Value];

                if ( channel != null )
                {
                    processChannels.Add( node.Value, channel );
                }
            }

            return processChannels;
        }

        /// <summary>
        /// Parses a fresh copy of the parent's parameters on each call and returns this module's
        /// element, or null. The document is handed out so that the setter can edit the same tree
        /// the element belongs to.
        /// </summary>
        private XmlElement GetModuleElement( out XmlDocument parameterXml, out XmlNamespaceManager namespaceManager )
        {
            string dtmParameters = _fdt1DtmProxy.DTMParameters.FdtXml;
            parameterXml = new XmlDocument();
            parameterXml.XmlResolver = null;
            namespaceManager = new XmlNamespaceManager( parameterXml.NameTable );
            namespaceManager.AddNamespace( "ns", "x-schema:DTMParameterSchema.xml" );
            namespaceManager.AddNamespace( "fdt", "x-schema:FDTDataTypesSchema.xml" );
            parameterXml.LoadXml( dtmParameters );
            string xQuery = "ns:FDT//ns:Module[@moduleId='" + ModuleID + "']";
            var moduleElement = (XmlElement)parameterXml.SelectSingleNode( xQuery, namespaceManager );
            return moduleElement;
        }

        /// <summary>
        /// Clears and drops both cached channel lists and the parent reference. After this, members
        /// that need the parent can no longer work.
        /// </summary>
        private void Dispose( bool dispose )
        {
            if ( _commChannelProxyCollection != null )
            {
                _commChannelProxyCollection.Clear();
                _commChannelProxyCollection = null;
            }

            if ( _processChannelProxyCollection != null )
            {
                _processChannelProxyCollection.Clear();
                _processChannelProxyCollection = null;
            }

            _fdt1DtmProxy = null;

            if ( dispose )
            {
                GC.SuppressFinalize( this );
            }
        }

        #endregion

        #region Local Variables

        /// <summary>
        /// These caches are filled on first read of CommChannels and ProcessChannels and reset to
        /// null by Dispose.
        /// </summary>
        CommChannelProxyCollection _commChannelProxyCollection;
        ProcessChannelProxyCollection _processChannelProxyCollection;

        /// <summary>
        /// This is the owning DTM proxy, the source of all parameter, function and channel data for
        /// this module.
        /// </summary>
        Fdt1DtmProxy _fdt1DtmProxy;
        /// <summary>
        /// This cache is empty until a matching function element has been found, and keeps its
        /// value afterwards.
        /// </summary>
        string _functionXml;

        #endregion
    }
}
