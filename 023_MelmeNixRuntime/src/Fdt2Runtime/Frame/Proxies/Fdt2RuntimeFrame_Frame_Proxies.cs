namespace MelmeNix.DtmRuntime.Fdt2.Frame.Proxies
{
    #region Using Directives

    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Utilities.Fdt2;
    using MelmeNix.DtmRuntime.Fdt2.Project;

    using Fdt;
    using Fdt.Communication;
    using Fdt.Dtm;
    using Fdt.Frame;
    using Fdt.FrameComponent.Utilities;

    using System.Globalization;
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Xml.Linq;

    #endregion Using Directives

    /// <summary>
    /// Writes one text log file per instance. The name is the DTM id plus the local creation time.
    /// If that file already exists, " (2)", " (3)" and so on are appended until a free name is
    /// found. Example: "X 2021-03-04 05-06-07 (2).txt" for a second logger created in the same
    /// second.
    /// </summary>
    internal class CommunicationLoggerFdt2
    {
        readonly string _logPath;

        public CommunicationLoggerFdt2(string logPath, string dtmId)
        {
            // Creating the directory here means a missing or unwritable log path throws at
            // construction, not on the first write.
            if (!Directory.Exists(logPath))
            {
                Directory.CreateDirectory(logPath);
            }

            // The same timestamp is captured once and reused, so every candidate name differs only
            // in the counter.
            DateTime currentDate = DateTime.Now;

            string fileName = String.Format(
                CultureInfo.InvariantCulture,
                "{0} {1:D4}-{2:D2}-{3:D2} {4:D2}-{5:D2}-{6:D2}.txt",
                dtmId,
                currentDate.Year,
                currentDate.Month,
                currentDate.Day,
                currentDate.Hour,
                currentDate.Minute,
                currentDate.Second);

            _logPath = Path.Combine(logPath, fileName);

            // Counting starts at 2 because the unnumbered name counts as the first file.
            int i = 2;

            // Only files that already exist are checked, so two loggers created in the same second
            // can still pick the same name if neither file has been written yet.
            while (File.Exists(_logPath))
            {
                fileName = String.Format(
                    CultureInfo.InvariantCulture,
                    "{0} {1:D4}-{2:D2}-{3:D2} {4:D2}-{5:D2}-{6:D2} ({7}).txt",
                    dtmId,
                    currentDate.Year,
                    currentDate.Month,
                    currentDate.Day,
                    currentDate.Hour,
                    currentDate.Minute,
                    currentDate.Second,
                    i);

                _logPath = Path.Combine(logPath, fileName);

                i++;
            }
        }

        public void LogBeginConnect(ConnectRequest request)
        {
            LogInfo("=====Start=============BeginConnect==================");
            LogDataType("ConnectRequest", request);
            LogInfo("=====Stop==============BeginConnect==================");
        }

        public void LogCancelConnect()
        {
            LogInfo("=====Start==========CancelConnect====================");
            LogInfo("=====Stop===========CancelConnect====================");
        }

        public void LogEndConnect(ConnectResponse connectResponse)
        {
            LogInfo("=====Start============EndConnect=====================");
            LogDataType("ConnectResponse", connectResponse);
            LogInfo("=====Stop=============EndConnect=====================");
        }

        /// <summary>
        /// A null request list still produces a matching Start/Stop pair in the log.
        /// </summary>
        public void LogBeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference)
        {
            LogInfo("=====Start==========BeginCommunicationRequest========");
            LogInfo("CommunicationReference: " + communicationReference.ToString());

            if (request == null)
            {
                LogInfo("=====Stop==========BeginCommunicationRequest=========");
                return;
            }

            foreach (TransactionRequest oneRequest in request)
            {
                LogDataType("TransactionRequest", oneRequest);
            }

            LogInfo("=====Stop===========BeginCommunicationRequest========");
        }

        public void LogCancelCommunication()
        {
            LogInfo("=====Start==========CancelCommunication==============");
            LogInfo("=====Stop===========CancelCommunication==============");
        }

        public void LogEndCommunicationRequest(FdtList<TransactionResponse> responses)
        {
            LogInfo("=====Start=========EndCommunicationRequest===========");

            if (responses != null)
            {
                foreach (TransactionResponse oneResponse in responses)
                {
                    LogDataType("TransactionResponse", oneResponse);
                }
            }

            LogInfo("=====Stop==========EndCommunicationRequest===========");
        }

        public void LogBeginDisconnect(DisconnectRequest request)
        {
            LogInfo("=====Start============BeginDisconnect================");
            LogDataType("DisconnectRequest", request);
            LogInfo("=====Stop=============BeginDisconnect================");
        }

        public void LogEndDisconnect()
        {
            LogInfo("=====Start==========EndDisconnect====================");
            LogInfo("=====Stop===========EndDisconnect====================");
        }

        /// <summary>
        /// A serialization failure is written into the log instead of being thrown, so logging
        /// never breaks the traced call.
        /// </summary>
        public void LogDataType<T>(string header, FdtDatatype<T> fdtDataType)
        {
            if (!String.IsNullOrEmpty(_logPath))
            {
                // Locks on the path string instance of this logger. LogInfo and LogXml take the
                // same lock again from the same thread, which is allowed because Monitor is
                // reentrant.
                lock (_logPath)
                {
                    if (fdtDataType == null)
                    {
                        LogInfo(header);
                        LogInfo("(FDT2 object is null)");
                        return;
                    }

                    try
                    {
                        string xmlFragment = DataContractHelper.Serialize(fdtDataType);
                        LogXml(header, xmlFragment);
                    }
                    catch (Exception exception)
                    {
                        LogInfo(header);
                        LogInfo("(could not deserialize FDT2 object " + exception.Message + ")");
                    }
                }
            }

            return;
        }

        /// <summary>
        /// The writer is opened in append mode and closed after each call. If the text is not
        /// well-formed XML, a note is written instead. This method takes no lock of its own, so
        /// unsynchronized callers depend on LogDataType holding it.
        /// </summary>
        public void LogXml(string header, string xml)
        {
            if (!String.IsNullOrEmpty(_logPath))
            {
                var streamWriter = new StreamWriter(_logPath, true);

                try
                {
                    streamWriter.WriteLine(header);
                    streamWriter.WriteLine();

                    try
                    {
                        // Parsing and re-serializing with XElement reformats the fragment as
                        // indented XML for readability.
                        string formattedxml = XElement.Parse(xml).ToString();
                        streamWriter.WriteLine(formattedxml);
                        streamWriter.WriteLine();
                        streamWriter.WriteLine();
                    }
                    catch (Exception exception)
                    {
                        streamWriter.WriteLine("(Could not log xml : " + exception.Message + ")");
                    }
                }
                finally
                {
                    streamWriter.Close();
                }
            }
        }

        public void LogInfo(string info)
        {
            // An empty path turns every logging call into a no-op.
            if (!String.IsNullOrEmpty(_logPath))
            {
                lock (_logPath)
                {
                    var streamWriter = new StreamWriter(_logPath, true);

                    try
                    {
                        streamWriter.WriteLine(info);
                        streamWriter.WriteLine();
                    }
                    finally
                    {
                        streamWriter.Close();
                    }
                }
            }
        }

        /// <summary>
        /// Writes the whole inner-exception chain, outermost first. The file is opened only under
        /// the lock, so a log entry of another thread is written and closed first.
        /// </summary>
        public void LogException(Exception exception)
        {
            lock (_logPath)
            {
                using (var streamWriter = new StreamWriter(_logPath, true))
                {
                    try
                    {
                        streamWriter.WriteLine("=====Start==========Exception====================");
                        streamWriter.WriteLine();

                        streamWriter.WriteLine("!! An exception occured:");

                        while (exception != null)
                        {
                            streamWriter.WriteLine("Type    : " + exception.GetType().Name);
                            streamWriter.WriteLine("Message : " + exception.Message);

                            if (!String.IsNullOrEmpty(exception.StackTrace))
                            {
                                streamWriter.WriteLine("StackTrace:" + exception.Message);
                                streamWriter.WriteLine(exception.StackTrace);
                            }

                            exception = exception.InnerException;

                            if (exception != null)
                            {
                                streamWriter.WriteLine();
                                streamWriter.WriteLine("! Inner Exception:");
                            }
                        }

                        streamWriter.WriteLine();
                        streamWriter.WriteLine("=====Stop==========Exception====================");
                    }
                    finally
                    {
                        streamWriter.Close();
                    }
                }
            }
        }
    }

#if OLDER_COPY // older copy, 030 builds Frame/Proxies/LoggingCommunicationProxy.cs
    /// <summary>
    /// ICommunication decorator that logs every call before forwarding it. For Begin and Cancel
    /// calls the request is logged before delegating. For End calls the response is logged only
    /// after the wrapped call returns. Exceptions are logged and rethrown with their original
    /// stack.
    /// </summary>
    class LoggingCommunicationProxy : ICommunication
    {
        readonly ICommunication _wrappedCommunication;
        readonly Fdt2CommunicationLogger _logger;

        public LoggingCommunicationProxy(
            ICommunication wrappedCommunication,
            string logPath,
            string dtmId)
        {
            _wrappedCommunication = wrappedCommunication;
            _logger = new Fdt2CommunicationLogger(logPath, dtmId);
        }

        public IAsyncResult BeginConnect(
            ConnectRequest request,
            AbortCallback abortCallback,
            ProgressCallback progress,
            AsyncCallback callback,
            object asyncState)
        {
            try
            {
                _logger.LogBeginConnect(request);
                return _wrappedCommunication.BeginConnect(
                    request,
                    abortCallback,
                    progress,
                    callback,
                    asyncState);
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            try
            {
                _logger.LogCancelConnect();
                _wrappedCommunication.CancelConnect(asyncResult);
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            try
            {
                // The wrapped call comes first so that the connect response can be logged. A
                // failure here is logged as an exception instead.
                ConnectResponse connectResponse = _wrappedCommunication.EndConnect(asyncResult);
                _logger.LogEndConnect(connectResponse);
                return connectResponse;
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public IAsyncResult BeginCommunicationRequest(
            FdtList<TransactionRequest> request,
            Guid communicationReference,
            ProgressCallback<FdtList<TransactionResponse>> progress,
            AsyncCallback callback,
            object asyncState)
        {
            try
            {
                _logger.LogBeginCommunicationRequest(request, communicationReference);
                return _wrappedCommunication.BeginCommunicationRequest(
                    request,
                    communicationReference,
                    progress,
                    callback,
                    asyncState);
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            try
            {
                _logger.LogCancelCommunication();
                _wrappedCommunication.CancelCommunicationRequest(asyncResult);
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            try
            {
                FdtList<TransactionResponse> transactionResponses = _wrappedCommunication.EndCommunicationRequest(asyncResult);
                _logger.LogEndCommunicationRequest(transactionResponses);
                return transactionResponses;
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public IAsyncResult BeginDisconnect(
            DisconnectRequest request,
            ProgressCallback progress,
            AsyncCallback callback,
            object asyncState)
        {
            try
            {
                _logger.LogBeginDisconnect(request);
                return _wrappedCommunication.BeginDisconnect(request, progress, callback, asyncState);
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            try
            {
                var disconnectResponse = _wrappedCommunication.EndDisconnect(asyncResult);
                // The disconnect response is not written to the log; only the marker pair is.
                _logger.LogEndDisconnect();
                return disconnectResponse;
            }
            catch (Exception exception)
            {
                _logger.LogException(exception);
                throw;
            }
        }
    }
#endif

    /// <summary>
    /// Wraps a role access so that it can be handed out as IDtmProxyRoleAccess. Disposing it
    /// disposes the wrapped role access, so that object must implement IDisposable.
    /// </summary>
    class DtmProxyRoleAccessProxy : IDtmProxyRoleAccess, IDisposable
    {
        private IDtmRoleAccess _dtmRoleAccess;

        public DtmProxyRoleAccessProxy(IDtmRoleAccess dtmRoleAccess)
        {
            _dtmRoleAccess = dtmRoleAccess;
        }

        public void Dispose()
        {
            ((IDisposable)_dtmRoleAccess).Dispose();
            // Once disposed, the property getters throw NullReferenceException.
            _dtmRoleAccess = null;
        }

        #region IDtmRoleAccess implementation

        /// <summary>
        /// Provides access to the device data for each type.
        /// </summary>
        public Fdt.Dtm.DataAccess.IDeviceData DeviceData
        {
            get { return _dtmRoleAccess.DeviceData; }
        }

        /// <summary>
        /// Provides access to instance data for this DTM.
        /// </summary>
        public Fdt.Dtm.DataAccess.IInstanceData InstanceData
        {
            get { return _dtmRoleAccess.InstanceData; }
        }

        /// <summary>
        /// Provides access to the networking elements within the instance data.
        /// </summary>
        public Fdt.Dtm.Network.INetworkData NetworkData
        {
            get { return _dtmRoleAccess.NetworkData; }
        }

        /// <summary>
        /// Provides access to process data.
        /// </summary>
        public Fdt.Dtm.IO.IProcessData ProcessData
        {
            get { return _dtmRoleAccess.ProcessData; }
        }

        /// <summary>
        /// Provides methods for performing a comparison for a DTM.
        /// </summary>
        public IComparison Comparison
        {
            get { return _dtmRoleAccess.Comparison; }
        }

        /// <summary>
        /// Provides methods for generating comparison reports for a DTM.
        /// </summary>
        public IReporting Reporting
        {
            get { return _dtmRoleAccess.Reporting; }
        }

        #endregion IDtmRoleAccess implementation
    }

#if OLDER_COPY // older copy, 030 builds Frame/Proxies/NetworkDataProxy.cs
    /// <summary>
    /// Re-raises the network events of the DTM under this proxy's own events, so subscribers attach
    /// to the proxy, not to the DTM. ActiveProtocols is read from and written to the container, not
    /// to the wrapped interface.
    /// </summary>
    class NetworkDataProxy : Fdt.Dtm.Network.INetworkData
    {
        #region Member Variables

        /// <summary>
        /// The network data of the DTM.
        /// </summary>
        private readonly Fdt.Dtm.Network.INetworkData _networkData;

        /// <summary>
        /// The DTM container of this proxy.
        /// </summary>
        private IDtmContainerFdt2 _fdt2DtmContainer;
        #endregion

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="NetworkDataProxy" /> class.
        /// </summary>
        /// <param name="fdt2DtmContainer">The FDT2 DTM container.</param>
        public NetworkDataProxy(Fdt2DtmContainer fdt2DtmContainer)
        {
            _fdt2DtmContainer = fdt2DtmContainer;

            // The interface is fetched once, before subscribing. The constructor throws
            // FdtInvalidStateException if the container or its DTM has no network data.
            _networkData = GetNetworkDataInterface();

            ConnectEvents(true);
        }

        #endregion

        #region INetworkData Members

        /// <summary>
        /// Occurs when address information for the DTM changes.
        /// </summary>
        public event Fdt.Dtm.Network.AddressInfoChangedEventHandler AddressInfoChanged;

        /// <summary>
        /// Occurs when network data information changes within the DTM.
        /// </summary>
        public event Fdt.Dtm.Network.NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;

        /// <summary>
        /// Gets/sets the active bus protocols reference list.
        /// </summary>
        public FdtList<Fdt.BusCategory> ActiveProtocols
        {
            get
            {
                // A null protocol set from the container is passed through as null, not as an
                // empty list.
                IEnumerable<BusCategory> activeProtocols = _fdt2DtmContainer.ActiveProtocols;

                if (activeProtocols == null)
                {
                    return null;
                }

                var busCategories = new FdtList<BusCategory>();
                busCategories.AddRange(activeProtocols);

                return Fdt2DatatypeHelper.GetValidList(busCategories);
            }
            set
            {
                _fdt2DtmContainer.SetActiveProtocolsToDtm(value);
            }
        }

        /// <summary>
        /// Gets the address information for a given protocol.
        /// </summary>
        /// <param name="protocolId">The protocol id.</param>
        /// <returns>
        /// The address info of the protocol with the given id.
        /// </returns>
        public Fdt.Dtm.Network.AddressInfo GetAddressInfo(Guid protocolId)
        {
            return _networkData.GetAddressInfo(protocolId);
        }

        /// <summary>
        /// Sets the address information.
        /// </summary>
        /// <param name="deviceAddresses">The device addresses.</param>
        public void SetAddressInfo(Fdt.Dtm.Network.AddressInfo deviceAddresses)
        {
            _networkData.SetAddressInfo(deviceAddresses);
        }

        /// <summary>
        /// Gets the related network data of the given protocol.
        /// </summary>
        /// <param name="protocolId">The protocol id.</param>
        /// <returns>The related network data.</returns>
        public Fdt.Dtm.Network.NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            return _networkData.GetNetworkDataInfo(protocolId);
        }

        /// <summary>
        /// Sets the given network data.
        /// </summary>
        /// <param name="networkData">The network data.</param>
        public void SetNetworkData(Fdt.Dtm.Network.NetworkData networkData)
        {
            _networkData.SetNetworkData(networkData);
        }

        #endregion

        /// <summary>
        /// Called when the container of this proxy is disposing.
        /// </summary>
        internal void ParentProxyDisposed()
        {
            // Unsubscribing first removes this proxy from the DTM's handler lists, so the DTM
            // stops referencing it after disposal.
            ConnectEvents(false);
            // After this, ActiveProtocols throws a NullReferenceException, while calls that
            // forward to the wrapped interface keep working.
            _fdt2DtmContainer = null;
        }

        /// <summary>
        /// Gets the network data interface.
        /// </summary>
        private Fdt.Dtm.Network.INetworkData GetNetworkDataInterface()
        {
            if (_fdt2DtmContainer == null || _fdt2DtmContainer.Dtm == null || _fdt2DtmContainer.Dtm.NetworkData == null)
            {
                throw new FdtInvalidStateException("The proxy object for the DTM has already been disposed of or the DTM is in an incorrect state.");
            }

            return _fdt2DtmContainer.Dtm.NetworkData;
        }


        /// <summary>
        /// Connects or disconnects to the events of the network data interface.
        /// </summary>
        /// <param name="connect">If set to <c>true</c>, connects to the events. If set to <c>false</c> disconnects from the
        /// events.</param>
        private void ConnectEvents(bool connect)
        {
            if (_networkData == null)
            {
                return;
            }

            if (connect)
            {
                _networkData.AddressInfoChanged += HandleAddressInfoChanged;
                _networkData.NetworkDataInfoChanged +=
                    HandleNetworkDataInfoChanged;
            }
            else
            {
                _networkData.AddressInfoChanged -= HandleAddressInfoChanged;
                _networkData.NetworkDataInfoChanged -=
                    HandleNetworkDataInfoChanged;
            }
        }

        private void InvokeAddressInfoChanged(Guid systemTag, Guid protocolid,
            FdtList<IdReference> changeddeviceaddresses)
        {
            // The handler is copied to a local first, so that a concurrent unsubscribe cannot null
            // it between the check and the call.
            var handler = AddressInfoChanged;

            if (handler != null)
            {
                handler(systemTag, protocolid, changeddeviceaddresses);
            }
        }

        private void InvokeNetworkDataInfoChanged(Guid systemTag, Guid protocolid,
            FdtList<IdReference> changednetworkdataitems)
        {
            var handler = NetworkDataInfoChanged;

            if (handler != null)
            {
                handler(systemTag, protocolid, changednetworkdataitems);
            }
        }

        private void HandleNetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            InvokeNetworkDataInfoChanged(dtmSystemTag, protocolId, changedNetworkDataItems);
        }

        private void HandleAddressInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {
            InvokeAddressInfoChanged(dtmSystemTag, protocolId, changedDeviceAddresses);
        }
    }
#endif

    /// <summary>
    /// Channel proxy handed to DTMs. It owns the container and disposes it. Communication is
    /// created lazily, on first access.
    /// </summary>
    class CommunicationChannelProxy : BaseAspectsFdt2, ICommunicationChannelProxy, IDisposable
    {
        ICommChannelContainerFdt2 _commChannelContainer;
        ICommunication _communication;

        public CommunicationChannelProxy(
            IBaseAspects baseAspects,
            ICommChannelContainerFdt2 commChannelContainer)
            : base(baseAspects)
        {
            _commChannelContainer = commChannelContainer;
        }

        #region IDisposable Members

        public void Dispose()
        {
            if (_commChannelContainer != null)
            {
                _commChannelContainer.Dispose();
                _commChannelContainer = null;
            }
        }

        #endregion

        #region ICommunicationChannelProxy Members

        ICommunication ICommunicationChannelProxy.Communication
        {
            get
            {
                // The first caller decides whether logging applies; later changes to the setting
                // have no effect on this instance.
                return _communication ?? (_communication = CreateCommunicationObject());
            }
        }

        Fdt.Communication.ISubscription ICommunicationChannelProxy.Subscription
        {
            get { return _commChannelContainer.Fdt2CommunicationChannel.Subscription; }
        }

        Fdt.Communication.IScanning  ICommunicationChannelProxy.Scanning
        {
            get { return _commChannelContainer.Fdt2CommunicationChannel.Scanning; }
        }

        FdtList<BusCategory>  ICommunicationChannelProxy.SupportedProtocols
        {
            get { return GetSupportedProtocols(); }
        }
        #endregion

        #region Member functions

        /// <summary>
        /// Wraps the channel in a logging proxy when the FDT2CommunicationLogPath setting is
        /// non-empty, and in a plain pass-through otherwise. A channel without an FDT2
        /// communication object throws InvalidOperationException.
        /// </summary>
        private ICommunication CreateCommunicationObject()
        {
            ICommunication wrappedCommunication = _commChannelContainer.Fdt2CommunicationChannel.Communication;

            if (wrappedCommunication != null)
            {
                string logPath = Settings.GetSetting(
                    "configuration/appSettings/directorypaths/add[@key = \"FDT2CommunicationLogPath\"]",
                    null);

                if (!String.IsNullOrEmpty(logPath))
                {
                    return new LoggingCommunicationProxy(wrappedCommunication, logPath, _commChannelContainer.DtmId);
                }

                return new CommunicationProxy(_commChannelContainer.Fdt2CommunicationChannel, BaseAspects.HartBasicAndFskInteroperabilityEnabled);
            }

            throw new InvalidOperationException();
        }

        /// <summary>
        /// The supported protocols are copied into a fresh list and then passed through
        /// FdtDatatypeHelper.GetValidList before being returned.
        /// </summary>
        private FdtList<BusCategory> GetSupportedProtocols()
        {
            var busCategories = new FdtList<BusCategory>();
            busCategories.AddRange(_commChannelContainer.Fdt2CommunicationChannel.SupportedProtocols);

            return Fdt2DatatypeHelper.GetValidList(busCategories);
        }

        #endregion
    }

#if OLDER_COPY // older copy, 030 builds Frame/Proxies/CommunicationProxy.cs
    /// <summary>
    /// Pure pass-through wrapper, so that callers receive a proxy object instead of the channel's
    /// own instance.
    /// </summary>
    class CommunicationProxy : ICommunication
    {
        readonly ICommunication _wrappedCommunication;

        public CommunicationProxy(ICommunication wrappedCommunication)
        {
            _wrappedCommunication = wrappedCommunication;
        }

        #region ICommunication Members

        public IAsyncResult BeginConnect(
            ConnectRequest request,
            AbortCallback abortCallback,
            ProgressCallback progress,
            AsyncCallback callback,
            object asyncState)
        {
            return _wrappedCommunication.BeginConnect(request, abortCallback, progress, callback, asyncState);
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            _wrappedCommunication.CancelConnect(asyncResult);
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            return _wrappedCommunication.EndConnect(asyncResult);
        }

        public IAsyncResult BeginCommunicationRequest(
            FdtList<TransactionRequest> request,
            Guid communicationReference,
            ProgressCallback<FdtList<TransactionResponse>> progress,
            AsyncCallback callback,
            object asyncState)
        {
            return _wrappedCommunication.BeginCommunicationRequest(request, communicationReference, progress, callback, asyncState);
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            _wrappedCommunication.CancelCommunicationRequest(asyncResult);
        }

        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return _wrappedCommunication.EndCommunicationRequest(asyncResult);
        }

        public IAsyncResult BeginDisconnect(
            DisconnectRequest request,
            ProgressCallback progress,
            AsyncCallback callback,
            object asyncState)
        {
            return _wrappedCommunication.BeginDisconnect(request, progress, callback, asyncState);
        }

        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            return _wrappedCommunication.EndDisconnect(asyncResult);
        }

        #endregion
    }
#endif

    /// <summary>
    /// Frame-side proxy for a DTM. It registers itself in the container's DtmReferences through a
    /// ReferenceHolder, labelled with the owner's system tag, for as long as it is alive. Most
    /// getters return null when the DTM is not loaded.
    /// </summary>
    class FrameDtmProxy : IDtmProxy, IDisposable
    {
        #region Member Variables

        private readonly ReferenceHolder _containerHolder;

        private IDtmContainerFdt2 _fdt2DtmContainer;

        private NetworkDataProxy _networkDataProxy;
        #endregion

        #region Construction
        public FrameDtmProxy(IDtmContainerFdt2 dtmContainer, Guid ownerDtmSystemTag)
        {
            _fdt2DtmContainer = dtmContainer;

            _containerHolder =
                new ReferenceHolder(
                    _fdt2DtmContainer.DtmReferences,
                    this,
                    "IDtmProxy" + " for " + ownerDtmSystemTag);
        }

        #endregion

        #region IDtmProxy Members

        /// <summary>
        /// Gets the unique system tag of this DTM instance.
        /// </summary>
        /// <value>The unique DTM instance identifier.</value>
        public Guid DtmSystemTag
        {
            get { return _fdt2DtmContainer.SystemTag; }
        }

        /// <summary>
        /// Gets the system GUI label.
        /// </summary>
        /// <value>The system GUI label.</value>
        public string DtmSystemGuiLabel
        {
            get { return _fdt2DtmContainer.DtmTag; }
        }

        /// <summary>
        /// Gets the type info.
        /// </summary>
        /// <value>The type info.</value>
        public Fdt.Dtm.TypeInfo DtmType
        {
            get
            {
                // The cast throws InvalidCastException if the device type info is not an
                // ITypeInfoProviderFdt2.
                ITypeInfoProviderFdt2 fdt2TypeInfoProvider = ((ITypeInfoProviderFdt2)_fdt2DtmContainer.DtmData.DeviceTypeInfo);

                return fdt2TypeInfoProvider.Fdt2TypeInfo;
            }
        }

        /// <summary>
        /// Provides access to instance data for this DTM.
        /// </summary>
        public Fdt.Dtm.DataAccess.IInstanceData InstanceData
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.InstanceData : null;
            }
        }

        /// <summary>
        /// Provides the ability to get the device data for this DTM.
        /// </summary>
        /// <value>The device data from this DTM.</value>
        public Fdt.Dtm.DataAccess.IDeviceData DeviceData
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.DeviceData : null;
            }
        }

        /// <summary>
        /// Provides access to the networking elements within the instance data.
        /// </summary>
        public Fdt.Dtm.Network.INetworkData NetworkData
        {
            get
            {
                // One NetworkDataProxy is created at most, and only while the DTM exposes network
                // data. Until then, the getter returns null, and it tries again on the next call.
                if (_networkDataProxy == null)
                {
                    IDtm dtm = _fdt2DtmContainer.Dtm;

                    if (dtm != null && dtm.NetworkData != null)
                    {
                        _networkDataProxy = new NetworkDataProxy(_fdt2DtmContainer);
                    }
                }

                return _networkDataProxy;
            }
        }

        /// <summary>
        /// Provides access to the process data of this DTM.
        /// </summary>
        /// <value>The process data interface.</value>
        public Fdt.Dtm.IO.IProcessData ProcessData
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.ProcessData : null;
            }
        }
        
        /// <summary>
        /// Returns DTM interface which provides methods for retrieving informations of the hardware
        /// (Serial, Revision, Manufacturer, Uptime, etc.).
        /// </summary>
        /// <value>The hardware information interface.</value>
        public Fdt.Dtm.IHardwareInformation HardwareInformation
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.HardwareInformation : null;
            }
        }

        /// <summary>
        /// Provides methods for performing a comparison for a DTM.
        /// </summary>
        public Fdt.Dtm.IComparison Comparison
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.Comparison : null;
            }
        }

        /// <summary>
        /// Provides methods for generating comparison reports for a DTM.
        /// </summary>
        public Fdt.Dtm.IReporting Reporting
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.Reporting : null;
            }
        }

        /// <summary>
        /// Gets the ports.
        /// </summary>
        /// <value>The ports.</value>
        public Fdt.Dtm.Network.IPorts Ports
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.Ports : null;
            }
        }

        /// <summary>
        /// Provides methods for messaging between DTM instances.
        /// </summary>
        /// <value>The DTM messaging.</value>
        public Fdt.Dtm.IDtmMessaging DtmMessaging
        {
            get
            {
                IDtm dtm = _fdt2DtmContainer.Dtm;

                return dtm != null ? dtm.DtmMessaging : null;
            }
        }

        /// <summary>
        /// Returns the role specific access of the DTM.
        /// </summary>
        /// <param name="roleId">Id of the role which Interface shall return.
        /// </param>
        /// <returns>Role specific access.</returns>
        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId)
        {
            IDtm dtm = _fdt2DtmContainer.Dtm;

            // Each call creates a new wrapper. Disposing it disposes the DTM's role access object
            // as well.
            return dtm != null ? new DtmProxyRoleAccessProxy(dtm.GetDtmRoleAccess(roleId)) : null;
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            // The network proxy is detached first, while the container is still set, so that its
            // event unsubscription runs before the container reference is released.
            if (_networkDataProxy != null)
            {
                _networkDataProxy.ParentProxyDisposed();
                _networkDataProxy = null;
            }

            // The null check makes repeated Dispose calls harmless; the reference holder is
            // released once.
            if (_fdt2DtmContainer != null)
            {
                _containerHolder.Dispose();
                _fdt2DtmContainer = null;
            }
        }

        #endregion
    }
}
