/*
 * Adapts an FDT 1.2.x DTM container for FDT2 callers. Proxies share one instance and register
 * through AddReference and ReleaseReference. The last release disposes the process data and the
 * reference holder, then calls onDisposed with the system tag. Address and network data reads
 * parse the container's DTM parameter XML with a protocol-specific transformer from the interop
 * manager. Writes rewrite that XML, store it, save the DTM, raise a change event and queue a
 * parent-notification job on the FDT2 event dispatcher. Active protocols are computed in the
 * constructor and stored on the 1.2.x container, where the protocol getter and SetNetworkData read
 * them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Frame;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Utilities;
using Fdt.Transformers;
using Fdt.Frame.Utilities;
using Fdt.FrameComponent.Utilities;
using System.Globalization;
using Fdt.Communication;

namespace MelmeNix.Runtime.FdtInterop
{
    /// <summary>
    /// There is one instance per FDT 1.2.x DTM. Toward FDT2 it is identified by DtmSystemTag, which
    /// is derived from the 1.2.x DtmId string.
    /// </summary>
    class Fdt2InteropDtmContainer
    {
        #region private members

        readonly IFdtInteropManager _interopManager;
        readonly DtmContainerManager _dtmContainerManager;
        /// <summary>
        /// These are the protocol ids offered by the parent channel. InitializeActiveProtocols
        /// keeps only the required protocols whose id appears in this sequence.
        /// </summary>
        readonly IEnumerable<Guid> _channelProtocolIds;

        /// <summary>
        /// Ties this container to the 1.2.x container's ClientReferences. It is disposed in
        /// ReleaseReference when the count reaches zero.
        /// </summary>
        readonly ReferenceHolder _containerHolder;

        /// <summary>
        /// Supplied by the owner and invoked with DtmSystemTag when the reference count reaches
        /// zero. It is set to null right after that call.
        /// </summary>
        Action<Guid> _onDisposed;

        private Fdt1DtmContainer _fdt1DtmContainer;
        private TypeInfo _fdt2TypeInfo;
        private Fdt2InteropProcessData _processData;
        /// <summary>
        /// Counts the live proxies. Cleanup runs only when a decrement lands exactly on zero.
        /// </summary>
        private int _referenceCount;

        #endregion

        #region constructor

        public Fdt2InteropDtmContainer(IFdtInteropManager interopManager,
            Fdt1DtmContainer fdt1DtmContainer,
            DtmContainerManager dtmContainerManager,
            IEnumerable<Guid> channelProtocolIds,
            Action<Guid> onDisposed)
        {
            _interopManager = interopManager;
            _fdt1DtmContainer = fdt1DtmContainer;
            _dtmContainerManager = dtmContainerManager;
            _channelProtocolIds = channelProtocolIds;

            _onDisposed = onDisposed;

            // The 1.2.x side stores DtmId as a string. Converting it to a Guid gives the key
            // passed to onDisposed and to both change notifications.
            DtmSystemTag = ComponentImplementation.Utilities.GuidConverter.StringToGuid(_fdt1DtmContainer.DtmId);

            //register all proxies. When the first is created,
            //AddReference() is called by the new proxy.
            //When all references are relased, we clean up the container
            _containerHolder = new ReferenceHolder(_fdt1DtmContainer.ClientReferences, this, "Fdt2InteropDtmContainer");

            // Runs last because it reads _fdt1DtmContainer, _channelProtocolIds and
            // _interopManager, which are assigned above.
            InitializeActiveProtocols();
        }

        #endregion

        #region public methods

        /// <summary>
        /// Called from each proxy's constructor through its RegisterWithDtmContainer(true).
        /// </summary>
        public void AddReference()
        {
            _referenceCount++;
        }

        public void ReleaseReference()
        {
            _referenceCount--;
            // Example: two proxies raise the count to 2. The first Dispose brings it to 1 and
            // nothing happens; the second brings it to 0 and runs the cleanup below.
            if (_referenceCount == 0)
            {
                // Process data is created lazily by GetProcessData, so it may not exist yet at
                // this point.
                if (_processData != null)
                {
                    _processData.Dispose();
                    _processData = null;
                }
                if (_fdt1DtmContainer != null)
                {
                    _containerHolder.Dispose();
                    // Clearing the 1.2.x container reference is the state that CheckNotDisposed
                    // tests.
                    _fdt1DtmContainer = null;
                }

                _onDisposed.Invoke(DtmSystemTag);
                _onDisposed = null;
            }
        }

        public Guid DtmSystemTag { get; private set; }

        public string DtmSystemGuiLabel
        {
            // The label is read from the 1.2.x DTM tag on every access; it is not cached.
            get { return _fdt1DtmContainer.GetDtmTag(); }
        }

        public TypeInfo DtmType
        {
            get
            {
                // Conversion is retried on each access until it yields a non-null result, which is
                // then cached.
                if (_fdt2TypeInfo == null)
                {
                    // Any exception from the cast to the 1.2.x provider or from the transformation
                    // is caught, and the property returns null for that call.
                    try
                    {
                        //workaround for FFB test container
                        Fdt12xTypeInfoProvider typeInfoProvider =
                            (Fdt12xTypeInfoProvider) _fdt1DtmContainer.DtmData.DeviceTypeInfo;
                        string xmlDeviceTypeInfo = typeInfoProvider.XmlDeviceTypeInfo;
                        // The interop manager's type transformer turns the XML form of the 1.2.x
                        // device type info into an FDT2 TypeInfo.
                        DtmTypeTransformer transformer = _interopManager.GetTypeTransformer();
                        _fdt2TypeInfo = transformer.CreateDeviceTypeInfo(xmlDeviceTypeInfo);
                    }
                    catch (Exception)
                    {

                    }
                    
                }
                return _fdt2TypeInfo;
            }
        }



        public IProcessData GetProcessData()
        {
            // Created once, then cached until ReleaseReference disposes it at zero references.
            if (_processData == null)
            {
                var dtmChannel = _fdt1DtmContainer.Fdt12XDtmObject as Ralronex.Fdt100.IDtmChannel;
                // If the 1.2.x DTM object does not implement IDtmChannel, nothing is cached and
                // null is returned. The next call tries again.
                if (dtmChannel != null)
                {
                    // The process data keeps the DtmParameterXml string current at creation. Later
                    // writes by SetAddressInfo or SetNetworkData replace the container's string
                    // and do not reach this stored one. DtmType yields null here when it is not a
                    // DeviceTypeInfo.
                    _processData = new Fdt2InteropProcessData(dtmChannel,
                        ComponentImplementation.Utilities.GuidConverter.StringToGuid(_fdt1DtmContainer.DtmId),
                        _interopManager,
                        this.DtmType as DeviceTypeInfo,
                        _fdt1DtmContainer.DtmId,
                        _fdt1DtmContainer.DtmParameterXml);
                }
            }

            return _processData;
        }



        /// <summary>
        /// Parses the whole DTM parameter XML with the transformer for protocolId and returns only
        /// its AddressInfo. Any failure surfaces as FdtOperationFailedException, with the original
        /// exception as the inner exception.
        /// </summary>
        public AddressInfo GetAddressInfo(Guid protocolId)
        {
            try
            {
                DtmParameterSchemaTransformer dtmTransformer =
                    _interopManager.GetDtmParameterSchemaTransformer(protocolId);

                string xml = _fdt1DtmContainer.DtmParameterXml;

                AddressInfo addressInfo = DtmParameterData.CreateFromXml(dtmTransformer, xml).AddressInfo;
                return addressInfo;
            }
            catch (Exception e)
            {
                throw new FdtOperationFailedException("The adapter could not convert the address info from FDT 1.2.x to FDT2", e);
            }
        }

        public void SetAddressInfo(AddressInfo addressInfo)
        {
            if (addressInfo == null)
            {
                throw new ArgumentNullException("addressInfo");
            }

            // A null DeviceAddresses is a no-op: no XML change, no save and no event.
            if (addressInfo.DeviceAddresses == null)
            {
                return;
            }

            try
            {
                Guid protocolId = addressInfo.ProtocolId;

                DtmParameterSchemaTransformer dtmTransformer =
                    _interopManager.GetDtmParameterSchemaTransformer(protocolId);

                string oldXml = _fdt1DtmContainer.DtmParameterXml;

                // Only the given protocol id is passed to ChangeAddress, even when more protocols
                // are active.
                string newXml = dtmTransformer.ChangeAddress(oldXml, addressInfo, new List<Guid> { protocolId });

                _fdt1DtmContainer.DtmParameterXml = newXml;

                // The new XML is stored and the DTM is saved before any change notification goes
                // out.
                _fdt1DtmContainer.SaveDtm();

                // Send event: use the values from AddressInfo
                FdtList<IdReference> changedDeviceAddresses = new FdtList<IdReference>();
                // The changed ids come from the input AddressInfo, not from the rewritten XML.
                // Each address Id is formatted with the invariant culture into an IdReference.
                foreach (DeviceAddress deviceAddress in addressInfo.DeviceAddresses)
                {
                    IdReference idReference = new IdReference(deviceAddress.Id.ToString(CultureInfo.InvariantCulture));
                    changedDeviceAddresses.Add(idReference);
                }

                InvokeAddressInfoChanged(DtmSystemTag, protocolId, changedDeviceAddresses);
            }
            catch (Exception e)
            {
                // This also wraps exceptions from SaveDtm and from event handlers, so callers see
                // a single exception type.
                throw new FdtOperationFailedException("The adapter could not convert the address info from FDT2 to FDT 1.2.x", e);
            }
        }

        /// <summary>
        /// Same parsing as GetAddressInfo, except that only the NetworkDataInfo part is returned.
        /// </summary>
        public NetworkDataInfo GetNetworkDataInfo(Guid protocolId)
        {
            try
            {
                DtmParameterSchemaTransformer dtmTransformer =
                    _interopManager.GetDtmParameterSchemaTransformer(protocolId);
                string xml = _fdt1DtmContainer.DtmParameterXml;
                NetworkDataInfo networkDataInfo = DtmParameterData.CreateFromXml(dtmTransformer, xml).NetworkDataInfo;
                return networkDataInfo;
            }
            catch (Exception e)
            {
                throw new FdtOperationFailedException("The adapter could not convert the network data info from FDT 1.2.x to FDT2", e);
            }
        }

        public void SetNetworkData(NetworkData networkData)
        {
            if (networkData == null)
            {
                throw new ArgumentNullException("networkData");
            }

            try
            {
                // Uses the protocols stored on the 1.2.x container, not a caller-supplied id. A
                // null or empty list throws here or at index 0, and that exception is wrapped
                // below.
                var protocolIds = _fdt1DtmContainer.ActiveProtocols.Select(p => p.ProtocolId).ToList();

                //Note: currently, only one protocol is supported
                Guid protocolId = protocolIds[0];

                DtmParameterSchemaTransformer dtmTransformer =
                    _interopManager.GetDtmParameterSchemaTransformer(protocolId);

                // Note: no priority specification, we use the first supported protocol of the DTM now.
                string xml = _fdt1DtmContainer.DtmParameterXml;
                NetworkDataInfo networkDataInfo = DtmParameterData.CreateFromXml(dtmTransformer, xml).NetworkDataInfo;

                // A false result means the parsed info held no item matching networkData. That
                // case becomes an exception, and nothing is written or saved.
                bool isReplaced = Fdt2Runtime.NetworkDataIterator.ReplaceNetworkData(networkDataInfo, networkData);

                if (!isReplaced)
                {
                    throw new FdtOperationFailedException(String.Format(CultureInfo.InvariantCulture,
                        "Could not replace the specified NetworkData item (id = {0}) because it was not found in the current NetworkDataInfo.",
                        networkData.Id));
                }

                // The whole updated info is written back for all active protocol ids, while the
                // event below names only the first one.
                string newXml = dtmTransformer.ChangeNetworkDataInfo(xml, networkDataInfo, protocolIds);

                _fdt1DtmContainer.DtmParameterXml = newXml;

                _fdt1DtmContainer.SaveDtm();

                // The event lists only the one item that was set, identified by its Id.
                InvokeNetworkDataInfoChanged(DtmSystemTag, protocolId, new FdtList<IdReference>(new IdReference(networkData.Id.ToString(CultureInfo.InvariantCulture))));
            }
            catch (Exception ex)
            {
                throw new FdtOperationFailedException("The adapter could not convert the address info from FDT2 to FDT 1.2.x", ex);
            }
        }

        /// <summary>
        /// The list is stored as given, without the filtering or GetValidList step the constructor
        /// applies.
        /// </summary>
        public void SetActiveProtocols(FdtList<BusCategory> activeProtocols)
        {
            _fdt1DtmContainer.ActiveProtocols = activeProtocols;
        }

        public FdtList<BusCategory> GetActiveProtocols()
        {
            var activeProtocols=_fdt1DtmContainer.ActiveProtocols;

            // A null list stays null rather than becoming an empty list.
            if (activeProtocols == null)
            {
                return null;
            }
            
            // The entries are copied into a new list before it is passed to GetValidList.
            FdtList<BusCategory> result = new FdtList<BusCategory>();
            result.AddRange(activeProtocols);
            return ComponentImplementation.Utilities.FdtDatatypeHelper.GetValidList(result);
        }

        #endregion

        #region events

#pragma warning disable 0067
        //this is called from the FDT1.2.x DTM
        public event AddressInfoChangedEventHandler AddressInfoChanged;
#pragma warning restore 0067

        /// <summary>
        /// Raises the local event for subscribed proxies first. It then always queues a
        /// parent-notification job on the FDT2 event dispatcher, even when no one is subscribed.
        /// </summary>
        void InvokeAddressInfoChanged(Guid systemTag, Guid protocolid, FdtList<IdReference> changedDeviceAddresses)
        {
            // Copying the handler to a local means an unsubscribe between the null check and the
            // call cannot lead to a null invocation.
            var addressInfoChanged = AddressInfoChanged;

            if (addressInfoChanged != null)
            {
                addressInfoChanged(systemTag, protocolid, changedDeviceAddresses);
            }

            //additon made acc. to FDT20 Spec V 1.2
            Fdt2Runtime.Frame.EventDispatcher dispatcher = _dtmContainerManager.Fdt2.EventDispatcher;
            dispatcher.AddInformParentDeviceAddressesChangedJob(systemTag, protocolid, changedDeviceAddresses);
        }



#pragma warning disable 0067
        //this is called from the FDT1.2.x DTM
        public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;
#pragma warning restore 0067

        /// <summary>
        /// Same two-step notification as for address changes, applied to changed network data
        /// items.
        /// </summary>
        void InvokeNetworkDataInfoChanged(Guid systemTag, Guid protocolid, FdtList<IdReference> changedNetworkDataItems)
        {
            var networkDataInfoChanged = NetworkDataInfoChanged;

            if (networkDataInfoChanged != null)
            {
                networkDataInfoChanged(systemTag, protocolid, changedNetworkDataItems);
            }

            //addition made acc. to FDT20 Spec V 1.2
            Fdt2Runtime.Frame.EventDispatcher dispatcher = _dtmContainerManager.Fdt2.EventDispatcher;
            dispatcher.AddInformParentNetworkDataItemsChangedJob(systemTag, protocolid, changedNetworkDataItems);
        }

        #endregion

        #region private methods



        /// <summary>
        /// Throws once ReleaseReference has cleared the 1.2.x container.
        /// </summary>
        void CheckNotDisposed()
        {
            if (_fdt1DtmContainer == null)
            {
                throw new FdtInvalidStateException();
            }
        }

        /// <summary>
        /// Filters the DTM's required protocols in three steps: keep those offered by the parent
        /// channel, then those the interop manager supports, then those that share a transformer
        /// with the first one accepted.
        /// </summary>
        void InitializeActiveProtocols()
        {
            BusCategory[] busCategories = _fdt1DtmContainer.DtmData.DeviceTypeInfo.RequiredProtocols;
            var busCategoriesFiltered = busCategories.Where(it => _channelProtocolIds.Contains(it.ProtocolId));

            FdtList<BusCategory> busCategoryList = new FdtList<BusCategory>();
            foreach (var busCategory in busCategoriesFiltered)
            {
                if (_interopManager.IsProtocolSupported(busCategory.ProtocolId))
                {
                    // Example: required protocols A, B and C are all offered and supported. A is
                    // accepted because the list is empty. B is added if IsSameTransformer(A, B)
                    // holds, and C is also compared against A, never against B.
                    if((busCategoryList.Count == 0) || 
                        _interopManager.IsSameTransformer(busCategoryList[0].ProtocolId, busCategory.ProtocolId))
                    {
                        busCategoryList.Add(busCategory);
                    }
                }
            }

            // The result is stored on the 1.2.x container, where GetActiveProtocols and
            // SetNetworkData read it later.
            _fdt1DtmContainer.ActiveProtocols = ComponentImplementation.Utilities.FdtDatatypeHelper.GetValidList(busCategoryList);
        }
        #endregion
    }
}
