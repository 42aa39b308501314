using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.FrameComponent.Utilities;
using Fdt.InteropServices.NativeUtilities;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// <see cref="IFdtCommunication"/> or <see cref="ICommunicationChannel"/> implementation for child <see cref="DtmDesign"/>s and <see cref="Fdt1DtmDesign" />s.
    /// </summary>
    internal partial class CommChannelContainer : BaseAspects, IDisposable
    {
        private readonly DtmContainerManager _dtmContainerManager;
        private readonly string _childDtmId;
        private readonly string _channelId;
        private readonly ReferenceHolder _containerHolder;

        private IEnvironmentCommChannels _environmentCommChannels;
        private Fdt1DtmContainer _fdt1DtmContainer;
        private Fdt2DtmContainer _fdt2DtmContainer;
        private IFdtCommunication _fdt1CommunicationChannel;
        private ICommunicationChannel _fdt2CommunicationChannel;
        private ICommunication _fdt2Communication;

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="CommChannelContainer" /> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="environmentCommChannels">Provider of communication channels from Frame environment.</param>
        /// <param name="channelId">The channel id.</param>
        /// <param name="dtmContainerManager">The container manager.</param>
        /// <param name="childDtmId">The child DTM id.</param>
        public CommChannelContainer(BaseAspects baseAspects, IEnvironmentCommChannels environmentCommChannels, string channelId, DtmContainerManager dtmContainerManager, string childDtmId)
            : base(baseAspects)
        {
            _environmentCommChannels = environmentCommChannels;
            _channelId = channelId;
            _dtmContainerManager = dtmContainerManager;
            _childDtmId = childDtmId;

            var traceMessage = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.CommChannelContainer004, channelId);
            LogEvent(LogEventTypeEnum.info, traceMessage);

            try
            {
                // The returned object may implement the FDT2 interface, the FDT1 interface, both,
                // or neither; each interface is tested separately below.
                var channelObject = environmentCommChannels.GetChannelReference(_channelId);
                ReadOnlyCollection<BusCategory> fdt2SupportedProtocols = null;
                _fdt2CommunicationChannel = channelObject as ICommunicationChannel;
                if (_fdt2CommunicationChannel != null)
                {
                    fdt2SupportedProtocols = _fdt2CommunicationChannel.SupportedProtocols.AsReadOnly();
                }

                ReadOnlyCollection<BusCategory> fdt1SupportedProtocols = null;
                _fdt1CommunicationChannel = channelObject as IFdtCommunication;
                if (_fdt1CommunicationChannel != null)
                {
                    fdt1SupportedProtocols = GetSupportedProtocols(_fdt1CommunicationChannel);
                }

                // When both generations are present, both must list the same protocol IDs, so a
                // child DTM sees the same protocols whichever interface it uses.
                if ((fdt1SupportedProtocols != null) && (fdt2SupportedProtocols != null)
                            && !SupportedProtocolsAreEqual(fdt1SupportedProtocols, fdt2SupportedProtocols))
                {
                    throw new RuntimeFrameException(this, "FDT1 and FDT2 channel implementation must support the same protocols.");
                }

                // FDT2 protocols take priority; if neither interface matched, SupportedProtocols
                // stays null.
                SupportedProtocols = fdt2SupportedProtocols ?? fdt1SupportedProtocols;
            }
            catch (Exception ex)
            {
                var errorMessage = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.CommChannelContainer002, channelId);
                // Every failure, including the protocol-mismatch exception above, is wrapped with
                // the channel ID before it is thrown again.
                throw RuntimeFrameException.GetCausalException(this, errorMessage, ex);
            }
        }

        private static bool SupportedProtocolsAreEqual(ReadOnlyCollection<BusCategory> fdt1SupportedBusCategories, ReadOnlyCollection<BusCategory> fdt2SupportedBusCategories)
        {
            if (fdt1SupportedBusCategories.Count != fdt2SupportedBusCategories.Count)
            {
                return false;
            }

            // Only counts and protocol IDs are compared. Duplicate IDs can make lists of equal
            // length match, for example {A, A} against {A, B}.
            return fdt1SupportedBusCategories.All(fdt1Protocol => fdt2SupportedBusCategories.Any(fdt2Protocol => fdt2Protocol.ProtocolId == fdt1Protocol.ProtocolId));
        }

        private static ReadOnlyCollection<BusCategory> GetSupportedProtocols(IFdtCommunication fdtCommunicationChannel)
        {
            string supportedProtocolsXml = fdtCommunicationChannel.GetSupportedProtocols();
            // Protocols reported by an FDT1 channel are always given the Software category type.
            BusCategory[] supportedProtocols = XmlFunctions.GetBusProtocolsAs(supportedProtocolsXml, BusCategory.CategoryType.Software);

            return new ReadOnlyCollection<BusCategory>(supportedProtocols);
        }

        /// <summary>
        /// Internall constructor for returning the communication channel from the parent container
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="dtmContainer">The parent DTM container</param>
        /// <param name="channelId">The channel id.</param>
        /// <param name="dtmContainerManager">The container manager.</param>
        /// <param name="childDtmId">The child DTM id.</param>
        public CommChannelContainer(BaseAspects baseAspects, IDtmContainer dtmContainer, string channelId, DtmContainerManager dtmContainerManager, string childDtmId)
            : base(baseAspects)
        {
            _dtmContainerManager = dtmContainerManager;
            _channelId = channelId;
            _childDtmId = childDtmId;

            // Only one kind of container is stored. Any other IDtmContainer leaves both fields
            // null, so DtmId and DtmSystemGuiLabel return an empty string.
            if (dtmContainer is Fdt1DtmContainer)
            {
                InitFromFdt1Container((Fdt1DtmContainer)dtmContainer);
            }
            else if (dtmContainer is Fdt2DtmContainer)
            {
                InitFromFdt2Container((Fdt2DtmContainer)dtmContainer);
            }

            // The holder registers this instance in the container's client references; disposing
            // releases it, and the finalizer path never does.
            _containerHolder = new ReferenceHolder(dtmContainer.ClientReferences, this, "CommChannelContainer");
        }

        /// <summary>
        /// Releases unmanaged resources and performs other cleanup operations before the
        /// <see cref="CommChannelContainer"/> is reclaimed by garbage collection.
        /// </summary>
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~CommChannelContainer()
        {
            try
            {
                // The finalizer only releases the COM channel and the environment channel
                // reference; it leaves managed objects such as the reference holder alone.
                Dispose(false);
            }
            catch (Exception)
            {
            }
        }
        
        #endregion

        #region Properties

        /// <summary>
        /// Gets the FDT 1 communication channel.
        /// </summary>
        /// <value>The FDT 1 communication channel.</value>
        public IFdtCommunication Fdt1CommunicationChannel
        {
            get
            {
                if (_fdt1CommunicationChannel == null)
                {
                    // If there is no native FDT1 channel, an interop channel is built on first
                    // access. After that the field is set, so SupportsNativeFdt1Channel also
                    // returns true.
                    CreateInteropFdt1Channel();
                }

                return _fdt1CommunicationChannel;
            }
        }

        #region IGenericCommunicationChannel Members

        /// <summary>
        /// Gets a value indicating whether the host container provides native operation for an FDT1 child container.
        /// If this method returns <b>false</b> the host container performs <a href="Runtime.FdtInterop.Fdt1InteropManager.html">interop operation</a>.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [supports native FDT1 channel]; otherwise, <c>false</c>.
        /// </value>
        public bool SupportsNativeFdt1Channel
        {
            get
            {
                // This only tells whether the field is set, so it can change from false to true
                // once Fdt1CommunicationChannel has been read.
                return _fdt1CommunicationChannel != null;
            }
        }

        /// <summary>
        /// Gets a value indicating whether [supports native FDT2 channel].
        /// </summary>
        /// <value>
        /// 	<c>true</c> if [supports native FDT2 channel]; otherwise, <c>false</c>.
        /// </value>
        public bool SupportsNativeFdt2Channel
        {
            get
            {
                return _fdt2CommunicationChannel != null;
            }
        }

        /// <summary>
        /// Gets the FDT 2 communication channel.
        /// </summary>
        /// <value>The FDT 2 communication channel.</value>
        public ICommunication Fdt2CommunicationChannel
        {
            get
            {
                if (_fdt2Communication == null)
                {
                    // The FDT2 communication is created lazily and kept, so repeated reads return
                    // the same instance.
                    PrepareFdt2Communication();
                }

                return _fdt2Communication;
            }
        }
        /// <summary>
        /// Gets the scanning interface of the wrapped <see cref="ICommunicationChannel"/> or <see cref="ICommunicationChannel"/>.
        /// </summary>
        /// <value>The scanning interface.</value>
        public IScanning Scanning
        {
            get
            {
                if (!SupportsNativeFdt2Channel)
                {
                    // A new interop scanning object is created on every read when the channel is
                    // not native FDT2.
                    return new Fdt2InteropScanning();
                }

                return _fdt2CommunicationChannel.Scanning;
            }
        }

        public ISubscription Subscription
        {
            get
            {
                if (!SupportsNativeFdt2Channel)
                {
                    // Subscription is only available on a native FDT2 channel; otherwise null is
                    // returned rather than an interop object.
                    return null;
                }

                return _fdt2CommunicationChannel.Subscription;
            }
        }

        /// <summary>
        /// Gets the child DTM id to which this interface is passed to.
        /// </summary>
        /// <value>The DTM id from the designed child DTM.</value>
        public string DtmId
        {
            get
            {
                if (_fdt1DtmContainer != null)
                {
                    return _fdt1DtmContainer.DtmId;
                }

                if (_fdt2DtmContainer != null)
                {
                    return _fdt2DtmContainer.DtmId;
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the child DTM's GUI label.
        /// </summary>
        /// <value>The DTM's GUI label in the system.</value>
        public string DtmSystemGuiLabel
        {
            get
            {
                if (_fdt1DtmContainer != null)
                {
                    return _fdt1DtmContainer.GetDtmTag();
                }

                if (_fdt2DtmContainer != null)
                {
                    return _fdt2DtmContainer.DtmTag;
                }

                return string.Empty;
            }
        }

        /// <summary>
        /// Gets the supported protocols.
        /// </summary>
        /// <value>The supported protocols.</value>
        public ReadOnlyCollection<BusCategory> SupportedProtocols
        {
            get;
            private set;
        }

        /// <summary>
        /// Gets the system topology inside the project if supported.
        /// </summary>
        /// <returns>The system topology</returns>
        public ISubTopology GetFdt2SubTopology()
        {
            if (!SupportsNativeFdt2Channel)
            {
                throw new InvalidOperationException(RuntimeFrameResources.InvalidOperationExceptionCommunicationChannelIsNotNativeFdt2);
            }

            return _fdt2CommunicationChannel.SubTopology;
        }
        #endregion
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing,
        /// or resetting unmanaged resources.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        #endregion

        private void InitFromFdt2Container(Fdt2DtmContainer dtmContainer)
        {
            if (dtmContainer == null)
            {
                throw new ArgumentNullException("dtmContainer");
            }

            _fdt2DtmContainer = dtmContainer;

            var message = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.CommChannelContainer003, _channelId);
            LogChannelEvent(LogEventTypeEnum.fdtInfo, message);

            // The proxy is disposed when this block ends, so the FDTChannel reference and the
            // protocol list must be copied out before it closes.
            using (IFDT2CommChannelProxy commChannelProxy = (IFDT2CommChannelProxy)_fdt2DtmContainer.CommChannelProxies[_channelId])
            {
                SupportedProtocols = new ReadOnlyCollection<BusCategory>(commChannelProxy.SupportedProtocols);
                _fdt2CommunicationChannel = commChannelProxy.FDTChannel;
            }
        }

        private void Dispose(bool disposing)
        {
            // Because the finalizer runs this branch, it skips logging and the managed objects,
            // which may already have been finalized.
            if (!disposing)
            {
                ComObjectHelper.ReleaseComObject(_fdt1CommunicationChannel);
                _fdt1CommunicationChannel = null;

                if (_environmentCommChannels != null)
                {
                    // Nulling the field after release stops a second Dispose call from releasing
                    // the channel reference twice.
                    _environmentCommChannels.ReleaseChannelReference(_channelId);
                    _environmentCommChannels = null;
                }
            }
            else
            {
                var message = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.CommChannelContainer005, _channelId);
                LogChannelEvent(LogEventTypeEnum.fdtInfo, message);

                if (_fdt1CommunicationChannel != null)
                {
                    ComObjectHelper.ReleaseComObject(_fdt1CommunicationChannel);
                    _fdt1CommunicationChannel = null;
                }

                if (_environmentCommChannels != null)
                {
                    _environmentCommChannels.ReleaseChannelReference(_channelId);
                    _environmentCommChannels = null;
                }

                _fdt1DtmContainer = null;
                _fdt2DtmContainer = null;

                if (_containerHolder != null)
                {
                    // The holder is disposed but not set to null, because the field is readonly.
                    _containerHolder.Dispose();
                }
            }
        }

        private void CreateInteropFdt1Channel()
        {
            // Without a child DTM ID no active protocols can be looked up, so the property then
            // returns null.
            if ((_fdt1CommunicationChannel == null) && (!string.IsNullOrEmpty(_childDtmId)))
            {
                IFdtInteropManager fdtInteropManager = IocContainer.Resolve<IFdtInteropManager>();

                var activeProtocols = GetChildActiveProtocols();

                // get all supported protocols from the surrounding DTM container that are requested by the child DTM
                _fdt1CommunicationChannel = fdtInteropManager.CreateFdt1Communication(this, _childDtmId, activeProtocols);
            }
        }

        private void PrepareFdt2Communication()
        {
            if (_fdt2Communication != null)
            {
                return;
            }

            if (_fdt2CommunicationChannel == null)
            {
                IFdtInteropManager fdtInteropManager = IocContainer.Resolve<IFdtInteropManager>();
                _fdt2Communication = fdtInteropManager.CreateFdt2Communication(this);
            }
            else
            {
                // A native FDT2 channel supplies its own Communication; interop is used only when
                // the channel object has no FDT2 interface.
                _fdt2Communication = _fdt2CommunicationChannel.Communication;
            }
        }

        private IEnumerable<BusCategory> GetChildActiveProtocols()
        {
            // The DTM is loaded only for this lookup, and the holder is disposed before the method
            // returns.
            using (var dtmContainerHolder = _dtmContainerManager.LoadDtm(_childDtmId))
            {
                IEnumerable<BusCategory> protocols = dtmContainerHolder.DtmContainer.ActiveProtocols;
                // The fallback applies only when the child DTM reports no active protocols and
                // this channel reports at least one.
                if (protocols == null && SupportedProtocols != null && SupportedProtocols.Count > 0)
                {
                    foreach (var supportedProtocol in SupportedProtocols)
                    {
                        // Each supported protocol that the child DTM also requires replaces the
                        // previous match, so the last match in SupportedProtocols order wins.
                        var numericallyInterchangeableProtocol = dtmContainerHolder.DtmContainer.DtmDeviceTypeInfo.RequiredProtocols.FirstOrDefault(requiredProtocol => requiredProtocol.ProtocolId == supportedProtocol.ProtocolId);
                        if (numericallyInterchangeableProtocol != null)
                        {
                            protocols = new FdtList<BusCategory>(numericallyInterchangeableProtocol);
                        }
                    }
                }

                // The result may be null if nothing matched, and it is passed to
                // CreateFdt1Communication in that form.
                return protocols;
            }
        }

        private void LogChannelEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            // When both containers are set, the FDT1 container is used for logging.
            IDtmContainer dtmContainer = (IDtmContainer)_fdt1DtmContainer ?? _fdt2DtmContainer;
            if (dtmContainer != null)
            {
                dtmContainer.LogDtmEvent(eventType, message, parameters);
            }
            else
            {
                // We don't have a DTM container to log.
                // Log event directly from the BaseAspects, but with channel id as DTM id.
                LogEvent logEvent = new LogEvent
                {
                    Type = eventType,
                    Source = "CommChannelContainer",
                    DtmId = _channelId,
                    DtmSystemGuiLabel = _channelId,
                    Message = message,
                    Data = parameters
                };
                LogEvent(logEvent);
            }
        }
    }
}
