/*
 * Wraps one FDT 2 communication channel for the child DTMs attached below it. A subclass
 * constructor must call InitializeCommunicationChannel, which stores the channel and reads its
 * protocols once, before any sub topology member is used. The Validate methods ask the channel's
 * sub topology whether an add, remove or reposition is allowed. The OnChild methods notify it
 * after the change. Each Begin call is finished at once by its End call. The DTM id, GUI label and
 * logging come from the subclass, and disposal raises the Disposed event.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    ///     Common base class of the containers of the FDT 2 communication channels a child DTM is connected to (of a
    ///     parent DTM, <see cref="DtmCommChannelContainerFdt2" />, or of the environment,
    ///     <see cref="EnvCommChannelContainerFdt2" />): the channel's protocols and its sub topology (written like the
    ///     FDT 3 runtime's CommChannelContainerFdt3, which is adapted from this class).
    /// </summary>
    internal abstract class CommChannelContainerFdt2 : BaseAspectsFdt2, ICommChannelContainerFdt2
    {
        /// <summary>
        ///     Id of the <see cref="ICommunicationChannel" /> wrapper object instance.
        /// </summary>
        protected readonly string ChannelId;

        /// <summary>
        /// Null until InitializeCommunicationChannel runs; SubTopology and every topology method
        /// dereference it.
        /// </summary>
        private ICommunicationChannel m_communicationChannel;
        private CommChannelContainerDisposed m_disposingHandler;
        /// <summary>
        /// A snapshot taken at initialization, so later changes to the channel's protocol list are
        /// not seen here.
        /// </summary>
        private IReadOnlyCollection<BusProtocol> m_supportedProtocols;

        protected CommChannelContainerFdt2(IBaseAspects baseAspects, string channelId) : base(baseAspects)
        {
            ChannelId = channelId;
        }

        /// <summary>
        ///     Gets the sub topology interface.
        /// </summary>
        protected ISubTopology SubTopology => m_communicationChannel.SubTopology;

        #region ICommChannelContainerFdt2 members

        public string DtmId => GetDtmId();

        public string DtmSystemGuiLabel => GetDtmSystemGuiLabel();

        /// <summary>
        /// False both when no snapshot exists (null) and when it is empty.
        /// </summary>
        public bool HasSupportedProtocol => SupportedProtocols?.Any() == true;

        public IReadOnlyCollection<BusProtocol> SupportedProtocols => m_supportedProtocols;

        public ICommunicationChannel Fdt2CommunicationChannel => m_communicationChannel;

        #endregion

        #region ISubTopology

        /// <summary>
        /// Asks the channel whether the DTM may be added below it.
        /// </summary>
        public bool ValidateAddChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ISubTopologyValidateAddChildCall, ChannelId);
            LogChannelEvent(LogEventTypeEnum.Method, message);

            var subTopology = SubTopology;
            // End is called straight after Begin with no callback or state, so this blocks until
            // the channel answers. The child's FDT 2 type info comes from the interop manager; for
            // an FDT 1.2 child it can be null. Channel exceptions reach the caller unwrapped.
            return subTopology.EndValidateAddChild(subTopology.BeginValidateAddChild(LookupChildTypeInfo(dtmSystemTag), dtmSystemTag, dtmSystemTagOfPredecessor, null, null));
        }

        /// <summary>
        /// Asks the channel whether the DTM may be removed from it; a failing channel counts as a refusal.
        /// </summary>
        public bool ValidateRemoveChild(Guid dtmSystemTag)
        {
            // The outer handler wraps failures outside the channel call, such as logging or
            // reaching the sub topology, as a causal RuntimeFrameException with Topology031.
            // Channel failures are handled inside.
            try
            {
                var startMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ISubTopologyValidateRemoveChildCall, ChannelId);
                LogChannelEvent(LogEventTypeEnum.Method, startMessage);

                var subTopology = SubTopology;

                bool valid;
                try
                {
                    valid = subTopology.EndValidateRemoveChild(subTopology.BeginValidateRemoveChild(dtmSystemTag, null, null));
                }
                catch (Exception ex)
                {
                    // A throwing channel counts as a refusal. The reason is Topology031, the
                    // separator and the exception message; it is logged and false is returned
                    // without rethrowing.
                    var reason = string.Concat(TopologyResources.Topology031, TopologyResources.TopologySeperator, ex.Message);
                    LogChannelEvent(LogEventTypeEnum.Method, reason);
                    return false;
                }

                // Only a refusal is logged, with Topology025 as the reason; an accepted removal
                // logs nothing beyond the call message.
                if (!valid)
                {
                    var reason = string.Concat(TopologyResources.Topology031, TopologyResources.TopologySeperator, TopologyResources.Topology025);
                    LogChannelEvent(LogEventTypeEnum.Method, reason);
                }

                return valid;
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, TopologyResources.Topology031, ex);
            }
        }

        /// <summary>
        /// Asks the channel whether the DTM may be moved behind another one.
        /// </summary>
        public bool ValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ISubTopologyValidateRepositionChildCall, ChannelId);
            LogChannelEvent(LogEventTypeEnum.Method, message);

            var subTopology = SubTopology;
            // Unlike ValidateRemoveChild, a failing channel call is not caught here and
            // propagates.
            var ok = subTopology.EndValidateRepositionChild(subTopology.BeginValidateRepositionChild(dtmSystemTag, dtmSystemTagOfPredecessor, null, null));
            if (!ok)
            {
                message = TopologyResources.Topology038 + TopologyResources.TopologySeperator + TopologyResources.Topology039;
                LogChannelEvent(LogEventTypeEnum.Method, message);
            }

            return ok;
        }

        public void OnChildAdded(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            try
            {
                var subTopology = SubTopology;
                subTopology.EndChildAdded(subTopology.BeginChildAdded(LookupChildTypeInfo(dtmSystemTag), dtmSystemTag, dtmSystemTagOfPredecessor, null, null));
            }
            catch (Exception ex)
            {
                // The exception carries this container's DtmId, the parent or environment side,
                // not the child's tag.
                throw new TopologyValidateAddException(this, DtmId, TopologyResources.Topology043, ex);
            }
        }

        public void OnChildRemoved(Guid dtmSystemTag)
        {
            try
            {
                var subTopology = SubTopology;
                subTopology.EndChildRemoved(subTopology.BeginChildRemoved(dtmSystemTag, null, null));
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, TopologyResources.Topology021, ChannelId);
                // Failures are wrapped with a message built from Topology021 and the channel id,
                // keeping the channel exception as the cause.
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }
        }

        public void OnChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor)
        {
            try
            {
                var subTopology = SubTopology;
                subTopology.EndChildRepositioned(subTopology.BeginChildRepositioned(dtmSystemTag, dtmSystemTagOfPredecessor, null, null));
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, TopologyResources.Topology042, ChannelId);
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }
        }

        #endregion

        #region IDisposable Members

        [SuppressMessage("Microsoft.Reliability", "CA2006:UseSafeHandleToEncapsulateNativeResources")]
        ~CommChannelContainerFdt2()
        {
            try
            {
                // Disposal without an explicit Dispose call also reaches Dispose(false), so
                // Disposed subscribers are raised on that path too. Exceptions are swallowed
                // because an exception escaping a finalizer ends the process.
                Dispose(false);
            }
            catch (Exception)
            {
                /* finalizer so just suppress */
            }
        }

        public event CommChannelContainerDisposed Disposed
        {
            add
            {
                // Locking on the instance keeps concurrent subscribe and unsubscribe calls from
                // losing a handler in the delegate combine.
                lock (this)
                {
                    m_disposingHandler += value;
                }
            }

            remove
            {
                lock (this)
                {
                    m_disposingHandler -= value;
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            // Suppressing finalization keeps the finalizer from raising Disposed a second time
            // after an explicit Dispose.
            GC.SuppressFinalize(this);
        }

        #endregion

        #region protected methods

        /// <summary>
        ///     Initializes the specified channel: its protocols are read once.
        /// </summary>
        protected void InitializeCommunicationChannel(ICommunicationChannel channel)
        {
            m_communicationChannel = channel;
            // The protocols are converted to BusProtocol values once; HasSupportedProtocol and
            // SupportedProtocols report this copy.
            m_supportedProtocols = Fdt2DatatypeHelper.ToBusProtocolCollection(channel.SupportedProtocols);
        }

        protected virtual void Dispose(bool disposing)
        {
            // Subscribers receive this container as the sender, for both explicit and finalizer
            // disposal.
            m_disposingHandler?.Invoke(this);
        }

        protected abstract string GetDtmId();

        protected abstract string GetDtmSystemGuiLabel();

        protected abstract void LogChannelEvent(LogEventTypeEnum type, string message, params object[] parameters);

        private TypeInfo LookupChildTypeInfo(Guid childDtmSystemTag)
        {
            // Resolves the IDtmInteropManagerFdt2 from the IoC container; the project scope
            // factory registers one when none exists. For FDT 1.2 children it returns the type
            // transformed by the FDT2-from-1 interop, and null for other versions.
            return IocContainer.Resolve<IDtmInteropManagerFdt2>(true).GetFdt2TypeInfo(childDtmSystemTag);
        }

        #endregion
    }
}
