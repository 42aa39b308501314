namespace MelmeNix.Runtime.FdtInterop
{
    using System.Linq;
    using System.Runtime.CompilerServices;

    using Fdt.Dtm;
    using Fdt.Dtm.Channels;
    using Fdt.Dtm.Communication;
    using Fdt.Dtm.DataAccess;
    using Fdt.Dtm.IO;
    using Fdt.Dtm.Network;
    using Fdt.Dtm.XmlParameterStructure;
    using Fdt.Transformers;

    using Ralronex.Fdt100;

    using FdtConstants = Ralronex.Fdt100.FdtConstants;

    using MelmeNix.Runtime.Fdt2Runtime.Project;
    using MelmeNix.Runtime.Utilities;

    /// <summary>
    /// Implements the Ralronex.Fdt100.IDtm and Ralronex.Fdt100.IDtmParameter interfaces of a DTM
    /// </summary>
    [System.CLSCompliant(false)]
    internal class Fdt1InteropDtm : BaseAspects, Ralronex.Fdt100.IDtm, IDtmParameter, IDtmSingleInstanceDataAccess
    {
        /// <summary>
        /// The Fdt2 DtmContainer
        /// </summary>
        protected readonly Fdt2DtmContainer _fdt2DtmContainer;

        /// <summary>
        /// An instance of the <see cref="IFdtInteropManager"/> for accessing Fdt information and infrastructure.
        /// </summary>
        protected readonly IFdtInteropManager _interopManager;

        /// <summary>
        /// Indicates a not implemented parameter access method.
        /// </summary>
        private const int E_FAIL = -2147467259;

        /// <summary>
        /// Contains the current caller systemTag
        /// </summary>
        protected string _callerSystemTag;

        /// <summary>
        /// Contains the current network requirements
        /// </summary>
        private readonly System.Collections.Generic.Dictionary<System.Guid, NetworkDataInfo> _cachedNetworkData = new System.Collections.Generic.Dictionary<System.Guid, NetworkDataInfo>();

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1InteropDtm"/> class.
        /// </summary>
        /// <param name="baseAspects">The container's base aspects</param>
        /// <param name="fdt2DtmContainer">The fdt2 DTM container</param>
        /// <param name="fdtInteropManager">The fdt interop manager.</param>
        public Fdt1InteropDtm(BaseAspects baseAspects, Fdt2DtmContainer fdt2DtmContainer, IFdtInteropManager fdtInteropManager)
            : base(baseAspects)
        {
            _fdt2DtmContainer = fdt2DtmContainer;
            _interopManager = fdtInteropManager;
            _callerSystemTag = null;
            // Runs after both fields are set, so it may read the container and the interop
            // manager; the body is empty, so the call has no effect.
            this.InitializeActiveProtocols();
        }

        /// <summary>
        /// Sets the caller sysetm tag.
        /// </summary>
        /// <param name="systemTag">The system tag.</param>
        public void SetCallerSysetmTag(string systemTag)
        {
            // Stored until replaced and read by each later GetParameters, SetParameters and
            // GetChannels call to look up the active protocol; null until a tag is set.
            _callerSystemTag = systemTag;
        }

        /// <summary>
        /// During this method volatile data can not be destroyed.
        /// This method is invoked before IFdtDtm.PrepareToRelease().
        /// </summary>
        /// <param name="systemTag">A unique system tag (i.e. a session ID) of the caller. It identifies the caller towards the DTM</param>
        /// <param name="container">An IFdtContainer object serves as an interface for calling back into the function of on FDT container</param>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.Environment(string systemTag, IFdtContainer container)
        {
            // do nothing - implemented in IInteropContainer.Environment()
            return false;
        }

        /// <summary>
        /// The newly instantiated DTM is initialized with device type relevant data.
        /// </summary>
        /// <param name="deviceType">The IODD device type specific identification data</param>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.InitNew(string deviceType)
        {
            // do nothing - no old devices are supported
            return false;
        }

        /// <summary>
        /// Only the port configuration from the DTM is set.
        /// Documents from DTM catalog shall not de set.
        /// This method shall only be used to establish a connection to the device.
        /// It may not change system relevant settings as project identification.
        /// </summary>
        /// <param name="userInfo">IDTM specific data; empty string only if the DTM is called the first time</param>
        /// <returns>Success/Failure, a failure results in a rollback (cancel) in the FDT host application</returns>
        bool Ralronex.Fdt100.IDtm.Config(string userInfo)
        {
            // do nothing - implemented in IInteropContainer.Config()
            return false;
        }

        /// <summary>
        /// The operational part of the DTM establishes communication channels to the device.
        /// </summary>
        /// <param name="communication">A COM object which serves as an interface for FDT communication function of the FDT frame</param>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.SetCommunication(IFdtCommunication communication)
        {
            // do nothing - implemented in IInteropContainer.SetCommunication()
            return false;
        }

        /// <summary>
        /// Prepare to release the DTM. This shuts down essential workload and runtime resources are setup for further parameter administration functionalities.
        /// For example, this means a sign-off from a device for device specific parameters is mandatory at release, according to the project rules.
        /// During this method volatile data can not be destroyed.
        /// </summary>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.PrepareToRelease()
        {
            // do nothing - implemented in IInteropContainer.PrepareToRelease()
            return false;
        }

        /// <summary>
        /// An explicit Sign-off event is not available in the FDT2 interface, otherwise a FDT1 DTM will not work properly.
        /// There a DTM tries to sign-in at most any interaction with the device.
        /// </summary>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.PrepareToReleaseCommunication()
        {
            // do nothing - implemented in IInteropContainer.PrepareToReleaseCommunication()
            return false;
        }

        /// <summary>
        /// Closes all communication channels held by a DTM and destroys any pointers to the COM object IFdtCommunication.
        /// If there are no other communication channels to the device, the last one will close the connection to the device hardware (for example, IP based connections).
        /// </summary>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.ReleaseCommunication()
        {
            // do nothing - implemented in IInteropContainer.ReleaseCommunication()
            return false;
        }

        /// <summary>
        /// Stop all activities in the DTM, so that its memory can be deallocated by the caller.
        /// </summary>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.PrepareToDelete()
        {
            // do nothing - implemented in IInteropContainer.PrepareToDelete()
            return false;
        }

        /// <summary>
        /// Used for change of the DTM user interface's texts or images to include the specified language.
        /// </summary>
        /// <param name="languageId">An OLE Primary/Sublanguage ID as per defined in WinNT.h</param>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.SetLanguage(int languageId)
        {
            // do nothing - implemented in DtmTranslationWrapper
            return false;
        }

        /// <summary>
        /// Provides functions of the DTM (Export, Import, backup,...)
        /// </summary>
        /// <param name="operationState">See OperationState enumeration</param>
        /// <returns>An XML compliant with schema XDataFunctionsSchema.xml, wrapped by an FDT root element. 
        /// Returns an empty string, if the DTM does not support any functions.     
        /// </returns>
        string Ralronex.Fdt100.IDtm.GetFunctions(string operationState)
        {
            // do nothing - DTM Functions withstood
            var xml = "<?xml version=\"1.0\"?>" +
                          "<FDT xmlns=\"x-schema:DTMFunctionsSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\">" +
                              "    <Functions fdt:name=\"\" label=\"\" help=\"\" />" +
                          "</FDT>";
            // The function list always holds one Functions element with empty name, label and
            // help, never an empty string, so the caller gets a valid document that offers no
            // function.
            return xml;
        }

        /// <summary>
        /// Calls a function defined by IFdtDtm.GetFunctions() in order to start a DTM function.
        /// </summary>
        /// <param name="invokeId">ID from the caller to assign a result to a specific function call. Empty string if all parameters default</param>
        /// <param name="functionCall">An XML compliant with schema XDataFunctionCallSchema.xml, wrapped by an FDT root element.            
        /// Includes the function name and optional parameters.</param>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.InvokeFunctionRequest(string invokeId, string functionCall)
        {
            // do nothing - DTM Functions withstood
            return false;
        }

        /// <summary>
        /// Enable/disable private dialog so that the FDT container can show/hide it in background.
        /// </summary>
        /// <param name="enabled">True if the private dialog is shown.</param>
        /// <returns>Success/Failure</returns>
        bool Ralronex.Fdt100.IDtm.PrivateDialogEnabled(bool enabled)
        {
            // do nothing - no private dialog support needed
            return false;
        }

        #region IDtmParameter implementation

        /// <summary>
        /// Gets an XML representation of the supported parameter; for schema reference see XDataParameterStructure.xml
        /// Returns an empty string (not an empty XML document) if no parameters are to be provided.
        /// </summary>
        /// <param name="parameterPath">The root path of the requested parameter set.
        /// Empty string request all parameters which are supported.
        /// /DeviceHandling
        ///  /XDD
        ///  /DTMSpecific
        ///   /WpfDialogs
        ///   /XamlDialogs
        /// /WsdlSchemaVersion/0.1           V0.2 or 0.3 ... supported wsdl schema version</param>
        /// <returns>XML formatted according to schema; can be empty</returns>
        string IDtmParameter.GetParameters(string parameterPath)
        {
            #region processing wrapper

            // The protocol lookup and the transformer lookup share one failure path: any exception
            // is logged with the inner exception text appended and rethrown wrapped as
            // FdtInteropException.
            System.Guid activeProtocolId;
            DtmParameterSchemaTransformer schemaTransformer;
            try
            {
                activeProtocolId = _interopManager.GetProtocol(_fdt2DtmContainer.DtmId, _callerSystemTag);
                schemaTransformer = _interopManager.GetDtmParameterSchemaTransformer(activeProtocolId);
            }
            catch (System.Exception ex)
            {
                var message = MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003 + System.Environment.NewLine + ex;
                this.LogEvent(LogEventTypeEnum.error, message);
                throw new MelmeNix.Runtime.Exceptions.FdtInteropException(this, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003, ex);
            }

            // The lookup can also return null without throwing; that case gets the same message
            // and exception type, but with no inner exception.
            if (schemaTransformer == null)
            {
                this.LogEvent(LogEventTypeEnum.error, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003);
                throw new MelmeNix.Runtime.Exceptions.FdtInteropException(this, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm003);
            }

            #endregion

            // The DTM is started before its active type and data sections are read below.
            _fdt2DtmContainer.StartDtm();

            var deviceTypeInfo = (Fdt.Dtm.DeviceTypeInfo)_fdt2DtmContainer.Dtm.ActiveType;
            // Works on a clone so the classification edits below never change the type info held
            // by the running DTM.
            deviceTypeInfo = (Fdt.Dtm.DeviceTypeInfo)deviceTypeInfo.Clone();

            // ToList copies the matches first; removing items while enumerating the live
            // collection would throw.
            var vciClassifications = deviceTypeInfo.DeviceClassifications.Where(classification => classification.Id == DeviceClassification.ClassificationId.SafetyController).ToList();
            if (vciClassifications.Any())
            {
                foreach (var vciClassification in vciClassifications)
                {
                    deviceTypeInfo.DeviceClassifications.Remove(vciClassification);
                }
            }

            // If removing the SafetyController entries leaves no classification at all,
            // IoInterface is added so the reported type always carries at least one.
            if (deviceTypeInfo.DeviceClassifications.Count == 0)
            {
                deviceTypeInfo.DeviceClassifications.Add(new DeviceClassification(DeviceClassification.ClassificationId.IoInterface));
            }

            ModificationInDtm modificationInDtm;
            if (_fdt2DtmContainer.Dtm.InstanceData != null)
            {
                // Captured here so the fallback XML in the catch block has a modification state
                // even if the try block fails early.
                modificationInDtm = _fdt2DtmContainer.Dtm.InstanceData.ModifiedInDtm;
            }
            else
            {
                this.LogEvent(LogEventTypeEnum.error, MelmeNix.Runtime.Resources.FdtInteropResources.Fdt1InteropDtm001);
                // With no instance data the reply reports NotModified and an error is logged; the
                // request still succeeds.
                modificationInDtm = ModificationInDtm.NotModified;
            }

            // The parameter data is built for the active protocol only, one protocol ID.
            var parameterData = new DtmParameterData(new[] { activeProtocolId })
            {
                DeviceTypeInfo = deviceTypeInfo,
                ModificationInDtm = modificationInDtm
            };

            Fdt.Dtm.IDtm dtm = _fdt2DtmContainer.Dtm;

            // Each section below is filled only when the DTM exposes it; a missing section leaves
            // that part of the XML empty instead of failing.
            try
            {
                if (dtm.Channels != null && dtm.Channels.CommunicationChannels != null)
                {
                    parameterData.ChannelInfo = dtm.Channels.CommunicationChannelInfos;
                }

                if (dtm.ProcessData != null)
                {
                    // Begin with no callback followed at once by End blocks until the process data
                    // is ready.
                    var asyncProcess = dtm.ProcessData.BeginGetProcessData(activeProtocolId, null, null);
                    var processDataInfo = dtm.ProcessData.EndGetProcessData(asyncProcess);
                    parameterData.ProcessDataInfo = processDataInfo;
                }

                if (dtm.NetworkData != null)
                {
                    // forceUpdate true always re-reads the network data and refreshes the cache,
                    // so SetParameters later compares against what was last reported here.
                    var netInfo = GetNetworkDatainfo(dtm, activeProtocolId, true);
                    parameterData.NetworkDataInfo = netInfo;

                    var addressInfo = dtm.NetworkData.GetAddressInfo(activeProtocolId);
                    parameterData.AddressInfo = addressInfo;
                }

                if (dtm.InstanceData != null)
                {
                    // Overwrites the value taken above with the same source; both read
                    // InstanceData.ModifiedInDtm.
                    parameterData.ModificationInDtm = dtm.InstanceData.ModifiedInDtm;
                }

                if (dtm.DeviceData != null)
                {
                    parameterData.ModificationInDevice = dtm.DeviceData.ModifiedInDevice;
                }

                var rawParameters = parameterData.CreateXml(schemaTransformer, _fdt2DtmContainer.DtmTag);

                return TransformerXmlHelper.ProcessXml(rawParameters);
            }
            catch (System.Exception exc)
            {
                // Any failure while gathering or serialising data is logged and answered with
                // minimal XML, so this method only throws for the protocol or transformer lookup.
                this.LogEvent(LogEventTypeEnum.exception, exc.Message, exc);
               
                // Devices without valid parameter information still get a minimal parameter XML.
                return CreateMinimumParameterXml(schemaTransformer, deviceTypeInfo, modificationInDtm, _fdt2DtmContainer.DtmTag);
            }
        }

        /// <summary>
        /// Creates the minimum parameter XML.
        /// </summary>
        /// <param name="transformer">The transformer.</param>
        /// <param name="deviceTypeInfo">The information about device type.</param>
        /// <param name="modificationInDtm">The status of modification in DTM.</param>
        /// <param name="systemGuiLabel">The system GUI label.</param>
        /// <returns>The minimum parameter XML</returns>
        private string CreateMinimumParameterXml(DtmParameterSchemaTransformer transformer, Fdt.Dtm.DeviceTypeInfo deviceTypeInfo, ModificationInDtm modificationInDtm, string systemGuiLabel)
        {
            // A null tag becomes an empty string before it is passed as the GUI label.
            if (systemGuiLabel == null)
            {
                systemGuiLabel = string.Empty;
            }   

            // Only type info, modification state, label and the transformer's own protocol IDs are
            // passed; channel, process, network and address data stay null.
            var xml = transformer.CreateParameterXml(deviceTypeInfo, modificationInDtm, null, null, null, null, null, systemGuiLabel, transformer.ProtocolId.ToList());
            var processed = TransformerXmlHelper.ProcessXml(xml);
            return processed;
        }

        /// <summary>
        /// Keeps the last network data read per protocol ID; with forceUpdate false a cached entry
        /// is returned without asking the DTM.
        /// </summary>
        private NetworkDataInfo GetNetworkDatainfo(Fdt.Dtm.IDtm dtm, System.Guid protocolId, bool forceUpdate)
        {
            if (_cachedNetworkData.ContainsKey(protocolId) && !forceUpdate)
            {
                return _cachedNetworkData[protocolId];
            }

            var netInfo = dtm.NetworkData.GetNetworkDataInfo(protocolId);

            // Remove then Add replaces an existing entry; Add alone throws on a duplicate key.
            if (_cachedNetworkData.ContainsKey(protocolId))
            {
                _cachedNetworkData.Remove(protocolId);
            }

            _cachedNetworkData.Add(protocolId, netInfo);

            return netInfo;
        }

        /// <summary>
        /// Sets parameter values; for schema reference see XDataParameterStructure.xml
        /// </summary>
        /// <param name="parameterPath">The root path of the parameter set to be updated.</param>
        /// <param name="fdtXmlDocument">XML document containing the FDT parameters to be set; conforms to schema XDataParameterStructure.xml.</param>
        /// <returns>Success/Failure</returns>
        bool IDtmParameter.SetParameters(string parameterPath, string fdtXmlDocument)
        {
            // Every failure, including the protocol lookup, is logged and turned into false; this
            // method never throws.
            try
            {
                var activeProtocolId = _interopManager.GetProtocol(_fdt2DtmContainer.DtmId, _callerSystemTag);
                var schemaTransformer = _interopManager.GetDtmParameterSchemaTransformer(activeProtocolId);
                if (schemaTransformer == null)
                {
                    return false;
                }

                var parameterData = DtmParameterData.CreateFromXml(schemaTransformer, fdtXmlDocument);

                var deviceSupportedBusCategories = _fdt2DtmContainer.DtmDeviceTypeInfo.RequiredProtocols;

                // Protocols are compared only when the XML names active protocols and the device
                // type lists required protocols; otherwise the current set stays.
                if (parameterData.ActiveProtocols != null && deviceSupportedBusCategories != null && deviceSupportedBusCategories.Any())
                {
                    var procotolIds = _fdt2DtmContainer.ActiveProtocols.ToList();

                    // An update is needed when the counts differ or a current protocol is missing
                    // from the request, e.g. current {A,B} against requested {A,C}: same count, B
                    // missing, so update.
                    var needProtocolUpdate = procotolIds.Count() != parameterData.ActiveProtocols.Count || procotolIds.Any(it => !parameterData.ActiveProtocols.Contains(it.ProtocolId));


                    if (needProtocolUpdate)
                    {
                        // Only protocols the device type supports are kept; requested IDs the
                        // device does not list are dropped silently.
                        var newBusCats = deviceSupportedBusCategories.Where(it => parameterData.ActiveProtocols.Contains(it.ProtocolId));
                        _fdt2DtmContainer.SetActiveProtocolsToDtm(newBusCats);
                    }
                }

                if (parameterData.AddressInfo != null)
                {
                    // Applied without the NetworkData null check used below, so a DTM without
                    // network data throws here and the method returns false.
                    _fdt2DtmContainer.Dtm.NetworkData.SetAddressInfo(parameterData.AddressInfo);
                }

                var dtm = _fdt2DtmContainer.Dtm;
                if (dtm.NetworkData != null && parameterData.NetworkDataInfo != null && parameterData.NetworkDataInfo.NetworkDataItems != null)
                {
                    // use cached data to compare with as it represents the data as valid for a specific protocol
                    // not every protocol might be available for a device
                    // also protocols which detect parameters by name hashes set want some structure within the name
                    // that's why we need to detect changes from cached, valid parameters not from just available one :)
                    var netInfo = GetNetworkDatainfo(dtm, activeProtocolId, false);

                    var networkDatas = parameterData.NetworkDataInfo.NetworkDataItems.OfType<NetworkData>();
                    foreach (var networkData in networkDatas)
                    {
                        // Each item is compared with the cached data for the active protocol, not
                        // with freshly read data, and written only when CheckForChanges reports a
                        // difference.
                        var needChange = MelmeNix.Runtime.Fdt2Runtime.NetworkDataIterator.CheckForChanges(netInfo, networkData);
                        
                        if (needChange == true)
                        {
                            dtm.NetworkData.SetNetworkData(networkData);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                this.LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
                return false;
            }

            return true;
        }

        #endregion 

        #region IDtmSingleInstanceDataAccess implementation

        /// <summary>
        /// Gets the single instance item list.
        /// </summary>
        /// <returns>XML reference for IDD-XSD schema: DTMItemListSchema.xml </returns>
        string IDtmSingleInstanceDataAccess.GetItemList()
        {
            // do nothing
            var xml = "<?xml version=\"1.0\"?>" +
                          "<FDT xmlns=\"x-schema:DTMItemListSchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\">" +
                              "    <DtmItemInfoList />" +
                          "</FDT>";
            // The item list is always empty; single-instance items are never offered.
            return xml;
        }

        /// <summary>
        /// Reads the single instance items.
        /// </summary>
        /// <param name="itemSelectionList">List of <see cref="DtmItemInfo"/> items request.</param>
        /// <returns>An XML reference of the parameter list(<see cref="DtmItemInfoList"/>)</returns>
        /// <remarks>XML reference for IDD-XSD schema: DTMItemListSchema.xml </remarks>
        string IDtmSingleInstanceDataAccess.Read(string itemSelectionList)
        {
            // do nothing
            System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(E_FAIL);
            // ThrowExceptionForHR with this failure code throws, so the return is never reached
            // and callers always get E_FAIL.
            return null;
        }

        /// <summary>
        /// Writes the single instance items back to the device.
        /// </summary>
        /// <param name="itemList">List of <see cref="DtmItemInfoList"/> items.</param>
        /// <returns>An XML reference of the parameter list(<see cref="DtmItemInfoList"/>)</returns>
        /// <remarks>XML reference for IDD-XSD schema: DTMItemListSchema.xml </remarks>
        string IDtmSingleInstanceDataAccess.Write(string itemList)
        {
            // do nothing
            System.Runtime.InteropServices.Marshal.ThrowExceptionForHR(E_FAIL);
            // Same as Read: always throws E_FAIL and never returns.
            return null;
        }

        #endregion 

        /// <summary>
        /// Initializes the active protocols.
        /// </summary>
        private void InitializeActiveProtocols()
        {
        }

    }
}
