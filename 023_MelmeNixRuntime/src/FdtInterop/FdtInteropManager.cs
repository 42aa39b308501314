using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Xml;
using Fdt;
using Fdt.Communication;
using Fdt.Deployment;
using Fdt.Frame;
using Fdt.Transformers;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Exceptions;
#if OLDER_COPY
using MelmeNix.Runtime.Fdt1Runtime.PlatformDependent;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Fdt2Runtime.Project;
#endif
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Fdt2Runtime.Registration;
using MelmeNix.Runtime.Resources;
using Ralronex.Fdt100;


namespace MelmeNix.Runtime.FdtInterop
{
#if OLDER_COPY // the older FDT runtimes' interop containers (025 and 026 hold the newer interops): only the transformer logic builds
    /// <summary>
    /// Interface of the FdtInterop manager
    /// </summary>
    internal interface IFdtInteropManager
    {
        #region Methods

        /// <summary>
        /// Creates a FDT1.2.x DTM Instance object for a FDT2 DTM
        /// </summary>
        /// <param name="dtmContainer">DTM container object</param>
        IDtm CreateFdt12xDtm(Fdt2DtmContainer dtmContainer, IEnumerable<Guid> channelProtocolIds);

        /// <summary>
        /// Creates a DTM proxy for a FDT1 DTM
        /// </summary>
        /// <param name="fdt1Container"> DTM container object</param>
        IDtmProxy CreateFdt2FrameProxy(Fdt1DtmContainer fdt1Container, IEnumerable<Guid> channelProtocolIds);

        /// <summary>
        /// Creates a FDT1 Communication object for a FDT2 Communication service
        /// </summary>
        IFdtCommunication CreateFdt1Communication(CommChannelContainer commChannelContainer, string childSystemTag, IEnumerable<BusCategory> activeProtocols);

        /// <summary>
        /// Creates a FDT2 Communication object for a FDT1 Communication Channel
        /// </summary>
        ICommunication CreateFdt2Communication(CommChannelContainer commChannelContainer);


        /// <summary>
        ///  Gets the Dtm Parameter Schema Transformer for the given protocol type
        /// </summary>
        DtmParameterSchemaTransformer GetDtmParameterSchemaTransformer(Guid protocolType);

        DtmTypeTransformer GetTypeTransformer();

        /// <summary>
        ///  Gets the FDT Channel Parameter Schema transformer for the given protocol type
        /// </summary>
        FdtChannelParameterSchemaTransformer GetFdtChannelParameterSchemaTransformer(Guid protocolType);
        
        /// <summary>
        ///  Gets the FDT Communication Schema transformer for the given protocol type
        /// </summary>
        FdtCommunicationSchemaTransformer GetFdtCommunicationSchemaTransformer(Guid protocolType);

        /// <summary>
        ///  Gets the FDT Scan Schema transformer for the given protocol type
        /// </summary>
        FdtScanSchemaTransformer2 GetFdtScanSchemaTransformer2(Guid protocolType);

        /// <summary>
        /// Verification if protocol guid is supported
        /// </summary>
        /// <param name="guid">Protocol guid</param>
        /// <returns>IsProtocolSupported</returns>
        bool IsProtocolSupported(Guid guid);

        /// <summary>
        /// Verification, if protocolA is supported by the transformer used for protocolB
        /// </summary>
        /// <param name="protocolA">First protocol guid</param>
        /// <param name="protocolB">Second protocol guid</param>
        bool IsSameTransformer(Guid protocolA, Guid protocolB);

        /// <summary>
        /// Gets the protocol for the specified system tag
        /// </summary>
        /// <param name="systemTag">TheSystem Tag</param>
        /// <remarks>
        /// Algorithm:
        /// 1.) It is checked if the DTM of the specified system tag provides information about the required 
        /// protocol
        /// 2.) The channel of the DTM used by the calling child is queried for a supported protocol
        /// 3.) The first supported protocol of the DTM is taken
        /// </remarks>
        Guid GetProtocol(string systemTag, string callerSystemTag);

        #endregion

    }

    internal class FdtInteropManager : BaseAspects, IFdtInteropManager
#else
    /// <summary>The protocol transformers of the transformer manifests in the FDT registry, for the FDT 1/2 interops.</summary>
    internal class FdtInteropManager : BaseAspects, IFdtTransformerManager
#endif
    {
        #region Members

        private readonly FrameProject _frameProject;
#if OLDER_COPY
        private readonly Dictionary<Guid, Fdt2InteropDtmContainer> _fdt2DtmInteropDtmContainers;
#endif
        private List<TransformerProvider> _transformerProviders;

        #endregion

        #region Constructors

        public FdtInteropManager(BaseAspects baseAspects, FrameProject frameProject) : base(baseAspects)
        {
            _frameProject = frameProject;
#if OLDER_COPY
            _fdt2DtmInteropDtmContainers = new Dictionary<Guid, Fdt2InteropDtmContainer>();
#endif
            Initialize();
        }

        #endregion

        #region Methods

#if OLDER_COPY // the older FDT runtimes' interop containers (025 and 026 hold the newer interops): only the transformer logic builds
        /// <summary>
        /// DTMs that expose ProcessData get the wrapper that includes channels. channelProtocolIds
        /// is ignored otherwise.
        /// </summary>
        public IDtm CreateFdt12xDtm(Fdt2DtmContainer dtmContainer, IEnumerable<Guid> channelProtocolIds)
        {
            if (dtmContainer.Dtm.ProcessData != null)
            {
                return new Fdt1InteropDtmWithChannels(this, dtmContainer, this, channelProtocolIds);
            }
            return new Fdt1InteropDtm(this, dtmContainer, this);
        }

        /// <summary>
        /// Returns one shared interop container per DTM id. Every proxy for the same FDT1 DTM wraps
        /// that same container. The container is dropped from the cache through
        /// OnFdt2InteropContainerDisposed, so a later call creates a fresh one. channelProtocolIds
        /// only takes effect when the container is first created.
        /// </summary>
        public IDtmProxy CreateFdt2FrameProxy(Fdt1DtmContainer fdt1Container, IEnumerable<Guid> channelProtocolIds)
        {
            Fdt2InteropDtmContainer dtmContainer;
            Guid guid = GuidConverter.StringToGuid(fdt1Container.DtmId);
            if (_fdt2DtmInteropDtmContainers.ContainsKey(guid))
            {
                dtmContainer = _fdt2DtmInteropDtmContainers[guid];
            }
            else
            {
                dtmContainer = new Fdt2InteropDtmContainer(this, fdt1Container, _frameProject.DtmContainerManager, channelProtocolIds, OnFdt2InteropContainerDisposed);
                _fdt2DtmInteropDtmContainers.Add(guid, dtmContainer);
            }
            return new Fdt2InteropDtmProxy(dtmContainer);
        }

        public IFdtCommunication CreateFdt1Communication(CommChannelContainer commChannelContainer, string childSystemTag, IEnumerable<BusCategory> activeProtocols)
        {
            if (commChannelContainer == null) throw new ArgumentNullException("commChannelContainer");
            if (activeProtocols == null) throw new ArgumentNullException("activeProtocols");
            Fdt1InteropCommunication fdt1InteropCommunication;
            fdt1InteropCommunication = new Fdt1InteropCommunication(this, commChannelContainer, childSystemTag, activeProtocols);
            // The FDT1 interop object is not returned directly. The caller receives the
            // synchronizer wrapping it.
            IFdtCommunication fdtCommunicationSynchronizer = NativeUtilities.CreateFdtCommunicationSynchronizer(fdt1InteropCommunication);
            return fdtCommunicationSynchronizer;
        }

        public ICommunication CreateFdt2Communication(CommChannelContainer commChannelContainer)
        {
            return new Fdt2InteropCommunication(this, commChannelContainer);
        }
#endif

        public DtmParameterSchemaTransformer GetDtmParameterSchemaTransformer(Guid protocolId)
        {
            var transformerProvider = GetTransformerProvider(protocolId);
            return transformerProvider.CreateDtmParameterSchemaTransformer();
        }

        public DtmTypeTransformer GetTypeTransformer()
        {
            var typeTransformer = new DtmTypeTransformer();
            return typeTransformer;
        }

        public FdtChannelParameterSchemaTransformer GetFdtChannelParameterSchemaTransformer(Guid protocolId)
        {
            var transformerProvider = GetTransformerProvider(protocolId);
            return transformerProvider.CreateFdtChannelParameterSchemaTransformer();
        }
        
        public FdtCommunicationSchemaTransformer GetFdtCommunicationSchemaTransformer(Guid protocolId)
        {
            var transformerProvider = GetTransformerProvider(protocolId);
            return transformerProvider.CreateFdtCommunicationSchemaTransformer();
        }

        public FdtScanSchemaTransformer2 GetFdtScanSchemaTransformer2(Guid protocolId)
        {
            var transformerProvider = GetTransformerProvider(protocolId);
            return transformerProvider.CreateFdtScanSchemaTransformer2();
        }

        public bool IsProtocolSupported(Guid guid)
        {
            bool isProtocolSupported;
            TransformerProvider transformerProvider = GetTransformerProvider(guid, false);
            isProtocolSupported = !(transformerProvider == null);
            return isProtocolSupported;
        }

        /// <summary>
        /// Returns false when no provider supports protocolA. Otherwise it returns true only if
        /// protocolB is handled by the same provider that handles protocolA.
        /// </summary>
        public bool IsSameTransformer(Guid protocolA, Guid protocolB)
        {
            bool isSameTransformer;
            var transformerProvider = GetTransformerProvider(protocolA, false);
            if (transformerProvider == null) return false;
            isSameTransformer = transformerProvider.SupportedProtocols.Contains(protocolB);
            return isSameTransformer;
        }

        /// <summary>The protocols of the transformer manifests.</summary>
        public IReadOnlyCollection<BusProtocol> SupportedProtocols
        {
            get { return _transformerProviders.SelectMany(it => it.SupportedProtocols).Select(it => new BusProtocol(it, null)).ToList(); }
        }

        public Fdt.Dtm.TypeInfo CreateDeviceTypeInfo(string deviceTypeInfoXml)
        {
            return GetTypeTransformer().CreateDeviceTypeInfo(deviceTypeInfoXml);
        }

#if OLDER_COPY // the older FDT runtimes' interop containers (025 and 026 hold the newer interops): only the transformer logic builds
        /// <summary>
        /// Returns Guid.Empty when no supported protocol is found. Throws if systemTag, or
        /// callerSystemTag when it is given, is not in the project.
        /// </summary>
        public Guid GetProtocol(string systemTag, string callerSystemTag)
        {
            Guid protocol = Guid.Empty;
            IDTMListItem dtm = _frameProject.DTMs[systemTag];
            TypeInfoProvider typeInfo = dtm.DTMTypeInfo;
            var requiresProtocol = typeInfo.RequiredProtocols != null &&
                                    typeInfo.RequiredProtocols.Any();

            // For a DTM that declares required protocols, only its active protocols are
            // considered. The channel and SupportedProtocols fallbacks are skipped.
            if (requiresProtocol)
            {   
                //if the DTM requires a protocol: return the first supported "active protocol"
                IEnumerable<BusCategory> activeProtocols = dtm.GetActiveProtocols();
                BusCategory busCategory = 
                    activeProtocols.FirstOrDefault(c => IsProtocolSupported(c.ProtocolId));
                if (busCategory != null)
                {
                    protocol = busCategory.ProtocolId;
                }
            }
            else 
            {
                if (!string.IsNullOrEmpty(callerSystemTag))
                {
                    //get the protocol from the channel of the parent that is used by the 
                    //calling child
                    //e.g. this is the case for calls from ChannelEdit where a protocol needs 
                    //to be set for the selected child channel
                    ITopologyNode trans = _frameProject.Topology.AllNodes[callerSystemTag];
                    // The channel is only looked up when systemTag is a direct parent of the
                    // caller. Otherwise the code falls through to the SupportedProtocols fallback.
                    if (trans.ParentNodes.Contains(systemTag))
                    {
                        string channelId = trans.GetCommChannelID(systemTag);
                        // The DTM is opened only to read its channel infos, and the proxy is
                        // disposed right after.
                        using (IDTMProxy commDtm = dtm.OpenDTM())
                        {
                            var channelInfos = commDtm.CommChannelInfos;
                            var channelInfo = channelInfos.FirstOrDefault(c => c.Id == channelId);
                            if (channelInfo != null)
                            {
                                var protocols = channelInfo.SupportedProtocols;
                                if (protocols != null)
                                {
                                    var supportedProtocol = protocols.FirstOrDefault(c => IsProtocolSupported(c.ProtocolId));
                                    if (supportedProtocol != null)
                                    {
                                        protocol = supportedProtocol.ProtocolId;
                                    }
                                }
                            }
                        }
                    }
                }

                if (protocol == Guid.Empty)
                {
                    //last try - take the first supported protocol
                    if (typeInfo.SupportedProtocols != null)
                    {
                        var busCategory =
                            typeInfo.SupportedProtocols.FirstOrDefault(c => IsProtocolSupported(c.ProtocolId));
                        if (busCategory != null)
                        {
                            protocol = busCategory.ProtocolId;
                        }
                    }
                }
            }
            return protocol;
        }
#endif

        /// <summary>
        /// Returns the first provider whose protocol list contains protocolId, so the order in
        /// which manifests were registered decides the winner. When throwException is true, a
        /// missing provider raises FdtInteropException instead of returning null.
        /// </summary>
        private TransformerProvider GetTransformerProvider(Guid protocolId, bool throwException = true)
        {
            TransformerProvider transformerProvider =
                _transformerProviders.FirstOrDefault(it => it.SupportedProtocols.Contains(protocolId));
            if (transformerProvider == null && throwException)
            {
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionTransformerManifestMissingOrInvalid, protocolId);
                throw new FdtInteropException(this, message);
            }
            return transformerProvider;
        }

        /// <summary>
        /// Groups manifests by transformer assembly. Each manifest whose name, public key token and
        /// version match an existing provider only adds its protocol to that provider, so one
        /// assembly yields exactly one provider. Assemblies are not loaded here; loading happens on
        /// the first Create call.
        /// </summary>
        private void Initialize()
        {
            _transformerProviders = new List<TransformerProvider>();
            var registryReader = IocContainer.Resolve<IFdtRegistryReader>();
            var transformerManifests = registryReader.GetTransformerManifests();
            foreach (var transformerManifest in transformerManifests)
            {
                bool newTransformerAssembly = true;
                foreach (var transformerProvider in _transformerProviders)
                {
                    if (TransformerProvider.CompareAssemblyInfos(transformerProvider.TransformerAssemblyInfo, transformerManifest.AssemblyInfo))
                    {
                        newTransformerAssembly = false;
                        transformerProvider.AddSupportedprotocol(transformerManifest.ProtocolId);
                        break;
                    }
                }

                if (newTransformerAssembly)
                {
                    _transformerProviders.Add(new TransformerProvider(this, transformerManifest));
                }
            }
        }

#if OLDER_COPY
        private void OnFdt2InteropContainerDisposed(Guid guid)
        {
            _fdt2DtmInteropDtmContainers.Remove(guid);
        }
#endif

        #endregion
    }

#if OLDER_COPY // the older FDT runtimes' interop containers (025 and 026 hold the newer interops): only the transformer logic builds
    internal static class FFOperations
    {

        public static Guid FFH1ProtocolId => new Guid("036D1691-387B-11D4-86E1-00E0987270B9");

        /// <summary>
        /// Replaces the FF communicationReference attribute on the first child of the root element
        /// with fmsRef, written as a lowercase "D"-format GUID. fdtRef is not used. If the element
        /// or attribute is absent, the XML is returned re-serialized but otherwise unchanged.
        /// </summary>
        internal static string SetReferencesInFdt1Xml(string originalXml, Guid fdtRef, Guid fmsRef)
        {
            NameTable xmlNameTable;
            XmlNamespaceManager namespaceMgr;
            XmlDocument xmlDocument;
            string xml;
            xmlNameTable = new NameTable();
            namespaceMgr = new XmlNamespaceManager(xmlNameTable);
            // The namespaces registered here are not used to look up the attribute below.
            // GetNamedItem matches the literal qualified name "fftypes:communicationReference".
            namespaceMgr.AddNamespace(string.Empty, "x-schema:FdtFFH1CommunicationSchema");
            namespaceMgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
            namespaceMgr.AddNamespace("fftypes", "x-schema:FdtFFDataTypesSchema.xml");
            namespaceMgr.AddNamespace("fms", "x-schema:FdtFFFmsSchema.xml");
            xmlDocument = new XmlDocument(xmlNameTable);
            // Clearing the resolver keeps LoadXml from fetching any external DTD or entity that
            // the incoming XML references.
            xmlDocument.XmlResolver = null;
            xmlDocument.LoadXml(originalXml);
            XmlNode actionNode = xmlDocument.DocumentElement != null ? xmlDocument.DocumentElement.FirstChild : null;
            if (actionNode != null && actionNode.Attributes != null)
            {
                var xmlAttribute = actionNode.Attributes.GetNamedItem("fftypes:communicationReference") as XmlAttribute;
                if (xmlAttribute != null)
                {
                    xmlAttribute.Value = fmsRef.ToString("D").ToLowerInvariant();
                }
            }
            xml = xmlDocument.OuterXml;
            return xml;
        }
        /// <summary>
        /// Uses reflection instead of a typed cast, so this assembly does not need a compile-time
        /// reference to the FF communication types. It walks the base-type chain until the FF FMS
        /// response type is found. It returns Guid.Empty if that type is not in the chain, or if
        /// the property is missing or is not a Guid.
        /// </summary>
        internal static Guid GetFmsCommunicationReference(TransactionResponse fdt2Response)
        {
            var commRef = Guid.Empty;
            Type transactionResponseType = fdt2Response.GetType();
            while (transactionResponseType != null)
            {
                if (transactionResponseType.FullName == "Fdt.Communication.FF.FFFmsTransactionResponse")
                    break;
                transactionResponseType = transactionResponseType.BaseType;
            }
            if (transactionResponseType != null)
            {
                var prop = transactionResponseType.GetProperty("FmsCommunicationReference");
                if (prop != null)
                {
                    var getMethod = prop.GetGetMethod();
                    if (getMethod != null && getMethod.ReturnType == typeof(Guid))
                    {
                        commRef = (Guid)getMethod.Invoke(fdt2Response, null);
                    }
                }
            }
            return commRef;
        }

        /// <summary>
        /// Same reflection walk as the response overload, applied to the FF FMS request type. It
        /// returns Guid.Empty when the type or property is not found.
        /// </summary>
        internal static Guid GetFmsCommunicationReference(TransactionRequest fdt2Request)
        {
            var commRef = Guid.Empty;
            Type transactionReqestType = fdt2Request.GetType();
            while (transactionReqestType != null)
            {
                if (transactionReqestType.FullName == "Fdt.Communication.FF.FFFmsTransactionRequest")
                    break;
                transactionReqestType = transactionReqestType.BaseType;
            }
            if (transactionReqestType != null)
            {
                var prop = transactionReqestType.GetProperty("FmsCommunicationReference");
                if (prop != null)
                {
                    var getMethod = prop.GetGetMethod();
                    if (getMethod != null && getMethod.ReturnType == typeof(Guid))
                    {
                        commRef = (Guid)getMethod.Invoke(fdt2Request, null);
                    }
                }
            }
            return commRef;
        }

        /// <summary>
        /// Matches by full type name anywhere in the inheritance chain, so derived transaction
        /// types also count. Objects that are neither TransactionRequest nor TransactionResponse
        /// always return false.
        /// </summary>
        internal static bool IsFmsTransactionType(object fdt2Transaction, string typeName)
        {
            if ((fdt2Transaction is TransactionRequest || fdt2Transaction is TransactionResponse))
            {
                Type type = fdt2Transaction.GetType();
                var typeFullName = string.Format(CultureInfo.InvariantCulture, "Fdt.Communication.FF.{0}", typeName);
                while (type != null)
                {
                    if (type.FullName == typeFullName)
                        return true;
                    type = type.BaseType;
                }
            }
            return false;
        }
    }

    /// <summary>
    /// Tracks one asynchronous FDT2 transaction batch. Completion is signalled only when every
    /// transaction in Request has a response. SetRequest must be called before any lookup,
    /// SetResponse or SetErrorresponse, because those methods read Request without a null check.
    /// </summary>
    internal class Fdt2CommunicationRequest : MelmeNix.Runtime.ComponentImplementation.Utilities.AsyncResult
    {
        #region Constructors
        public Fdt2CommunicationRequest(Guid communicationReference, Guid protocolId, AsyncCallback callback, Fdt.ProgressCallback<FdtList<Fdt.Communication.TransactionResponse>> progress, object asyncState)
            : base(callback, asyncState)
        {
            CommunicationReference = communicationReference;
            ProtocolId = protocolId;
            Progress = progress;
        }
        #endregion

        #region Properties
        public ReadOnlyCollection<Fdt2Transaction> Request { get; private set; }
        public FdtList<Fdt.Communication.TransactionResponse> Response { get; private set; }
        public Guid CommunicationReference { get; private set; }
        public Guid ProtocolId { get; private set; }
        public ProgressCallback<FdtList<Fdt.Communication.TransactionResponse>> Progress { get; private set; }
        #endregion

        #region Methods

        public void SetRequest(IList<Fdt2Transaction> request)
        {
            Request = new ReadOnlyCollection<Fdt2Transaction>(request);
        }

        public bool ContainsRequest(string invokeId)
        {
            var fdt2Transaction = Request.FirstOrDefault(it => it.InvokeId == invokeId);
            return (fdt2Transaction != null);
        }

        public TransactionRequest GetRequest(string invokeId)
        {
            var fdt2Transaction = Request.FirstOrDefault(it => it.InvokeId == invokeId);
            if (fdt2Transaction != null)
                return fdt2Transaction.TransactionRequest;
            else
                return null;
        }

        /// <summary>
        /// Throws ArgumentException when invokeId matches no transaction in this batch. If several
        /// transactions share an invokeId, only the first one is updated.
        /// </summary>
        public void SetResponse(string invokeId, TransactionResponse transactionResponse)
        {
            var fdt2Transaction = Request.FirstOrDefault(it => it.InvokeId == invokeId);
            if (fdt2Transaction == null)
                throw new ArgumentException("invokeId");

            fdt2Transaction.TransactionResponse = transactionResponse;
            fdt2Transaction.IsComplete = true;

            InvokeProgressCallback();

            CheckAllComplete();
        }

        /// <summary>
        /// Unlike SetResponse, this raises no progress callback. It copies the request Id onto the
        /// error response so the caller can match it to its transaction.
        /// </summary>
        public void SetErrorresponse(string invokeId, TransactionResponse errorResponse)
        {
            var fdt2Transaction = Request.FirstOrDefault(it => it.InvokeId == invokeId);
            if (fdt2Transaction == null)
                throw new ArgumentException("invokeId");

            // errorResponse must not be null. Its Id is overwritten with the Id of the matching
            // request.
            errorResponse.Id = fdt2Transaction.TransactionRequest.Id;
            fdt2Transaction.TransactionResponse = errorResponse;
            fdt2Transaction.IsComplete = true;

            CheckAllComplete();
        }

        private void CheckAllComplete()
        {
            // Non-short-circuit AND over all transactions. If Request is empty this yields true,
            // so the request completes immediately with an empty response list.
            var allComplete = Request.Aggregate(true, (current, it) => current & it.IsComplete);
            if (allComplete)
            {
                FdtList<Fdt.Communication.TransactionResponse> responseList = new FdtList<Fdt.Communication.TransactionResponse>();
                foreach (var fdt2Transaction in Request)
                {
                    responseList.Add(fdt2Transaction.TransactionResponse);
                }

                Response = FdtDatatypeHelper.GetValidList(responseList);
                SetComplete();
            }
        }

        private void InvokeProgressCallback()
        {
            // Any exception thrown by the caller's progress callback is swallowed, so a faulty
            // callback cannot stop completion from being signalled.
            try
            {
                if (Progress != null)
                {
                    var allComplete = Request.Aggregate(true, (current, it) => current & it.IsComplete);
                    // No progress is reported for the final response. CheckAllComplete signals
                    // completion right after, and the full list is delivered through Response
                    // instead.
                    if (false == allComplete)
                    {
                        FdtList<Fdt.Communication.TransactionResponse> responseList = new FdtList<Fdt.Communication.TransactionResponse>();
                        responseList.AddRange(Request.Where(transactionInfo => transactionInfo.IsComplete).Select(transactionInfo => transactionInfo.TransactionResponse));
                        // Progress percentage uses integer division and rounds down. For example,
                        // 2 of 3 complete gives 200 / 3 = 66. Request.Count is never zero here,
                        // because the empty case is caught by the allComplete check above.
                        int percent = responseList.Count * 100 / Request.Count;

                        FdtList<Fdt.Communication.TransactionResponse> validResponseList = FdtDatatypeHelper.GetValidList(responseList);
                        Progress(new ProgressInfo<FdtList<Fdt.Communication.TransactionResponse>>(percent, validResponseList), AsyncState);
                    }
                }
            }
            catch
            {
            }
        }

        #endregion
    }

    internal class Fdt2ConnectRequest : MelmeNix.Runtime.ComponentImplementation.Utilities.PendingAsyncResult<string, string>
    {
        public Fdt2ConnectRequest(AsyncCallback callback, object asyncState, string idenitifier, Fdt.Communication.AbortCallback abortCallback, Guid protocolId)
            : base(callback, asyncState, idenitifier)
        {
            AbortCallback = abortCallback;
            ProtocolId = protocolId;
        }

        public Fdt.Communication.AbortCallback AbortCallback { get; private set; }
        public Guid ProtocolId { get; private set; }

        /// <summary>
        /// Drops the abort callback so it cannot be invoked after the connect request has finished.
        /// </summary>
        public void Cleanup()
        {
            AbortCallback = null;
        }
    }

    internal class Fdt2DisconnectRequest : MelmeNix.Runtime.ComponentImplementation.Utilities.PendingAsyncResult<string, string>
    {
        public Fdt2DisconnectRequest(Guid communicationReference, AsyncCallback callback, object asyncState, string idenitifier)
            : base(callback, asyncState, idenitifier)
        {
            IsAbort = false;
            CommunicationReference = communicationReference;
            ConnectionAborted = false;
        }

        public bool IsAbort { get; set; }
        public bool ConnectionAborted { get; private set; }
        public Guid CommunicationReference { get; private set; }

        /// <summary>
        /// Marks the disconnect as aborted and wakes any waiters. This assumes the base class's
        /// AsyncWaitHandle is a ManualResetEvent; if it is not, the cast throws.
        /// </summary>
        public void OnConnectionAborted()
        {
            ConnectionAborted = true;
            ((ManualResetEvent)(object)AsyncWaitHandle).Set();
        }
    }

    /// <summary>
    /// Holds one transaction within a batch. InvokeId must be unique within a batch, because
    /// lookups use the first match only.
    /// </summary>
    internal class Fdt2Transaction
    {
        public TransactionRequest TransactionRequest { get; set; }
        public TransactionResponse TransactionResponse { get; set; }
        public string InvokeId { get; set; }
        public string FieldbusFrame { get; set; }
        public bool IsComplete { get; set; }
    }
#endif

    internal class TransformerProvider : BaseAspects
    {
        #region Members
        private Assembly _transformerAssembly;
        private TransformerTypeAttribute _transformerTypeAttribute;
        private List<Guid> _supportedProtocols;
        #endregion

        #region Constructors

        public TransformerProvider(BaseAspects baseAspects, TransformerManifest manifest) : base(baseAspects)
        {
            TransformerAssemblyInfo = manifest.AssemblyInfo;
            _supportedProtocols = new List<Guid>();
            _supportedProtocols.Add(manifest.ProtocolId);
        }

        #endregion

        #region Properties
        public AssemblyInfo TransformerAssemblyInfo { get; private set; }

        public IEnumerable<Guid> SupportedProtocols { get { return _supportedProtocols; } }
        #endregion

        #region Methods

        public void AddSupportedprotocol(Guid protocol)
        {
            _supportedProtocols.Add(protocol);
        }

        /// <summary>
        /// Two assemblies are treated as the same only when name, public key token and version are
        /// all equal. Path is not compared.
        /// </summary>
        public static bool CompareAssemblyInfos(AssemblyInfo assemblyInfoA, AssemblyInfo assemblyInfoB)
        {
            if (assemblyInfoA.Name != assemblyInfoB.Name)
                return false;
            if (assemblyInfoA.PublicKeyToken != assemblyInfoB.PublicKeyToken)
                return false;
            if (assemblyInfoA.Version != assemblyInfoB.Version)
                return false;

            return true;
        }

        /// <summary>
        /// Loads the assembly once and caches it. A later call skips the load only when both the
        /// assembly and the attribute are already set. Every load failure is rethrown as
        /// FdtInteropException.
        /// </summary>
        private void LoadTransformerAssembly()
        {
            if (_transformerAssembly != null && _transformerTypeAttribute != null)
                return;

            string transformerAssemblyString = null;
            // A path is used only when it is an absolute file URI. Any other case falls back to
            // loading by the strong name.
            if (TransformerAssemblyInfo.Path != null && TransformerAssemblyInfo.Path.IsAbsoluteUri && TransformerAssemblyInfo.Path.IsFile)
            {
                //try to load assembly by path
                transformerAssemblyString = GetAssemblyPath(TransformerAssemblyInfo);
                try
                {
                    _transformerAssembly = Assembly.LoadFrom(transformerAssemblyString);
                }
                catch (Exception ex)
                {
                    var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionTransformerAssemblyFailedToLoadFrom, transformerAssemblyString);
                    throw new FdtInteropException(this, message, ex);
                }
            }
            else
            {
                //try to load assembly by name
                transformerAssemblyString = string.Format(CultureInfo.InvariantCulture, "{0}, Version={1}, Culture=neutral, PublicKeyToken={2}", TransformerAssemblyInfo.Name, TransformerAssemblyInfo.Version.ToString(4), TransformerAssemblyInfo.PublicKeyToken);
                try
                {
                    _transformerAssembly = Assembly.Load(transformerAssemblyString);
                }
                catch (Exception ex)
                {
                    var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionTransformerAssemblyFailedToLoad, transformerAssemblyString);
                    throw new FdtInteropException(this, message, ex);
                }
            }

            try
            {
                _transformerTypeAttribute = _transformerAssembly.GetCustomAttributes(typeof(TransformerTypeAttribute), false).FirstOrDefault() as TransformerTypeAttribute;
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionLoadingTransformerTypeAttributeFromTransformerAssemblyFailed, transformerAssemblyString);
                throw new FdtInteropException(this, message, ex);
            }

            // An assembly without TransformerTypeAttribute cannot supply transformer types, so
            // this is treated as a load failure.
            if (_transformerTypeAttribute == null)
            {
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionMissingTransformerTypeAttributeInTransformerAssembly, transformerAssemblyString);
                throw new FdtInteropException(this, message);
            }
        }

        public DtmParameterSchemaTransformer CreateDtmParameterSchemaTransformer()
        {
            LoadTransformerAssembly();
            DtmParameterSchemaTransformer dtmParameterSchemaTransformer = null;
            try
            {
                var transformerType = _transformerTypeAttribute.DtmParameterSchemaTransformerType;
                // A null transformer type, or a type that cannot be cast, ends up in the catch
                // below and is reported as "(null)" or by the type's full name.
                dtmParameterSchemaTransformer = (DtmParameterSchemaTransformer)Activator.CreateInstance(transformerType);
            }
            catch (Exception ex)
            {
                var typeName = _transformerTypeAttribute.DtmParameterSchemaTransformerType != null
                        ? _transformerTypeAttribute.DtmParameterSchemaTransformerType.FullName
                        : "(null)";
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionFailedToCreateDtmParameterSchemaTransformer, _transformerAssembly.CodeBase, typeName);
                throw new FdtInteropException(this, message, ex);
            }
            return dtmParameterSchemaTransformer;
        }

        public FdtChannelParameterSchemaTransformer CreateFdtChannelParameterSchemaTransformer()
        {
            LoadTransformerAssembly();
            FdtChannelParameterSchemaTransformer fdtChannelParameterSchemaTransformer = null;
            try
            {
                var transformerType = _transformerTypeAttribute.FdtChannelParameterSchemaTransformerType;
                fdtChannelParameterSchemaTransformer = (FdtChannelParameterSchemaTransformer)Activator.CreateInstance(transformerType);
            }
            catch (Exception ex)
            {
                var typeName = _transformerTypeAttribute.FdtChannelParameterSchemaTransformerType != null
                        ? _transformerTypeAttribute.FdtChannelParameterSchemaTransformerType.FullName
                        : "(null)";
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionFailedToCreateFdtChannelParameterSchemaTransformer, _transformerAssembly.CodeBase, typeName);
                throw new FdtInteropException(this, message, ex);
            }
            return fdtChannelParameterSchemaTransformer;

        }

        public FdtCommunicationSchemaTransformer CreateFdtCommunicationSchemaTransformer()
        {
            LoadTransformerAssembly();
            FdtCommunicationSchemaTransformer fdtCommunicationSchemaTransformer = null;
            try
            {
                var transformerType = _transformerTypeAttribute.FdtCommunicationSchemaTransformerType;
                fdtCommunicationSchemaTransformer = (FdtCommunicationSchemaTransformer)Activator.CreateInstance(transformerType);
            }
            catch (Exception ex)
            {
                var typeName = _transformerTypeAttribute.FdtCommunicationSchemaTransformerType != null
                        ? _transformerTypeAttribute.FdtCommunicationSchemaTransformerType.FullName
                        : "(null)";
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionFailedToCreateFdtCommunicationSchemaTransformer, _transformerAssembly.CodeBase, typeName);
                throw new FdtInteropException(this, message, ex);
            }
            return fdtCommunicationSchemaTransformer;
        }

        public FdtScanSchemaTransformer2 CreateFdtScanSchemaTransformer2()
        {
            LoadTransformerAssembly();
            FdtScanSchemaTransformer2 fdtScanSchemaTransformer2 = null;
            try
            {
                Type transformerType = _transformerTypeAttribute.FdtScanSchemaTransformerType;
                fdtScanSchemaTransformer2 = (FdtScanSchemaTransformer2)Activator.CreateInstance(transformerType);
            }
            catch (Exception ex)
            {
                string typeName = _transformerTypeAttribute.FdtScanSchemaTransformerType != null
                    ? _transformerTypeAttribute.FdtScanSchemaTransformerType.FullName
                    : "(null)";
                // This reuses the communication-schema message resource for scan-transformer
                // failures.
                string message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionFailedToCreateFdtCommunicationSchemaTransformer,
                    _transformerAssembly.CodeBase, typeName);
                throw new FdtInteropException(this, message, ex);
            }

            return fdtScanSchemaTransformer2;
        }

        /// <summary>
        /// Joins the URI's local path with the assembly name and appends ".dll" when missing; the
        /// extension check ignores case. For example, folder C:\T plus name Foo gives C:\T\Foo.dll.
        /// Throws FdtInteropException if the file does not exist.
        /// </summary>
        private string GetAssemblyPath(AssemblyInfo transformerAssemblyInfo)
        {
            //document provides information about a DLL path
            string dllPath = transformerAssemblyInfo.Path.LocalPath;
            string assemblyName = transformerAssemblyInfo.Name;
            string assemblyString = Path.Combine(dllPath, assemblyName);
            string ext = Path.GetExtension(assemblyString);
            //if filename has no ".dll" extension -> append it
            if (String.Compare(ext, ".dll", true, CultureInfo.InvariantCulture) != 0)
            {
                assemblyString += ".dll";
            }
            if (!File.Exists(assemblyString))
            {
                var message = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionTransformerAssemblyDoesNotExist, assemblyString);
                throw new FdtInteropException(this, message);
            }

            return assemblyString;
        }
        #endregion
    }
}
