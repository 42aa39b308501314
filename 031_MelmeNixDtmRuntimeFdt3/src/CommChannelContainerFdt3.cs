using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using Fdt.Communication;
using Fdt.Dtm;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Common;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    ///     Common base class for the <see cref="DtmCommChannelContainerFdt3" />.
    /// </summary>
    internal abstract class CommChannelContainerFdt3 : BaseAspectsFdt3, ICommChannelContainerFdt3
    {
        /// <summary>
        ///     Id of the <see cref="ICommunicationChannel" /> wrapper object instance.
        /// </summary>
        protected readonly string ChannelId;

        /// <summary>
        /// Stays null until a derived constructor calls InitializeCommunicationChannel; SubTopology
        /// and the topology methods dereference it, so they must not run before that call.
        /// </summary>
        private ICommunicationChannel m_communicationChannel;
        private CommChannelContainerDisposed m_disposingHandler;
        private IReadOnlyCollection<BusProtocol> m_supportedProtocols;

        /// <summary>
        /// Initializes a new instance of the <see cref="CommChannelContainerFdt3"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="channelId">The channel id.</param>
        protected CommChannelContainerFdt3(IBaseAspects baseAspects, string channelId) : base(baseAspects)
        {
            ChannelId = channelId;
        }

        /// <summary>
        ///     Gets the sub topology interface.
        /// </summary>
        protected ISubTopology SubTopology => m_communicationChannel.SubTopology;

        #region ICommChannelContainerFdt3 members

        /// <summary>
        ///     Gets the id of the DTM.
        /// </summary>
        public string DtmId => GetDtmId();

        /// <summary>
        ///     Gets the system guilabel of the DTM.
        /// </summary>
        /// <value>The system GUI label.</value>
        public string DtmSystemGuiLabel => GetDtmSystemGuiLabel();

        /// <summary>
        ///     Gets a value indicating whether the communication channel can handle devices for one or more protocols.
        /// </summary>
        public bool HasSupportedProtocol => SupportedProtocols?.Any() == true;

        /// <summary>
        ///     Gets the protocols that can be handled by a communication channel.
        /// </summary>
        public IReadOnlyCollection<BusProtocol> SupportedProtocols => m_supportedProtocols;

        /// <summary>
        /// Stores the protocol list taken from the channel during initialization;
        /// HasSupportedProtocol treats null and empty alike and returns false for both.
        /// </summary>
        private void SetSupportedBusProtocols(IReadOnlyCollection<BusProtocol> categories)
        {
            m_supportedProtocols = categories;
        }

        /// <summary>
        ///     Gets the <see cref="ICommunicationChannel" /> interface that this wrapper object represents.
        /// </summary>
        public ICommunicationChannel Fdt3CommunicationChannel => m_communicationChannel;

        #endregion

        #region ISubTopology

        /// <summary>
        /// Validates the AddChild of a DTM.
        /// </summary>
        /// <param name="parent">The parent</param>
        /// <param name="child">The child</param>
        /// <returns></returns>
        public bool ValidateAddChild(Guid parent, Guid child)
        {
            // Each validation is logged before the sub topology is called, so a call that then
            // throws still leaves a trace in the channel log.
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ISubTopologyValidateAddChildCall, ChannelId);
            LogChannelEvent(LogEventTypeEnum.Method, message);

            var subTopology = SubTopology;
            // The child type info is looked up by the parent id, because LookupChildTypeInfo is
            // passed the parent here even though its parameter is named for the child.
            return subTopology.EndValidateAddChild(subTopology.BeginValidateAddChild(LookupChildTypeInfo(parent), parent, child, null, null));
        }

        /// <summary>
        /// Validates the RemoveChild of a DTM.
        /// </summary>
        /// <param name="syntopNodeId">The node id</param>
        /// <returns></returns>
        public bool ValidateRemoveChild(Guid syntopNodeId)
        {
            // The outer handler only sees failures from logging or from reading SubTopology; a
            // failing Begin or End call is caught by the inner handler.
            try
            {
                var startMessage = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ISubTopologyValidateRemoveChildCall, ChannelId);
                LogChannelEvent(LogEventTypeEnum.Method, startMessage);

                var subTopology = SubTopology;

                bool valid;
                try
                {
                    // Begin and End are called back to back with no callback, so this blocks until
                    // the channel returns its answer.
                    valid = subTopology.EndValidateRemoveChild(subTopology.BeginValidateRemoveChild(syntopNodeId, null, null));
                }
                catch (Exception ex)
                {
                    // A channel exception counts as a refusal: the message is logged and false is
                    // returned instead of rethrowing.
                    var reason = string.Concat(TopologyResources.Topology031, TopologyResources.TopologySeperator, ex.Message);
                    LogChannelEvent(LogEventTypeEnum.Method, reason);
                    return false;
                }

                // A plain refusal is logged with its own reason, so the log shows whether the
                // channel said no or failed.
                if(!valid)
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
        /// Validates a reposition request.
        /// </summary>
        /// <param name="syntopNodeId">The communication channel syntop node id.</param>
        /// <param name="newParentId">Syntop node id of the new parent.</param>
        /// <returns></returns>
        public bool ValidateRepositionChild(Guid syntopNodeId, Guid newParentId)
        {
            var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.ISubTopologyValidateRepositionChildCall, ChannelId);
            LogChannelEvent(LogEventTypeEnum.Method, message);

            var subTopology = SubTopology;
            // Unlike ValidateRemoveChild, an exception from the channel is not caught here and
            // reaches the caller unchanged.
            var ok = subTopology.EndValidateRepositionChild(subTopology.BeginValidateRepositionChild(syntopNodeId, newParentId, null, null));
            if(!ok)
            {
                message = TopologyResources.Topology038 + TopologyResources.TopologySeperator + TopologyResources.Topology039;
                LogChannelEvent(LogEventTypeEnum.Method, message);
            }

            return ok;
        }

        /// <summary>
        /// Forwards the ChildAdded event to the communication channel.
        /// </summary>
        /// <param name="parent">The parent</param>
        /// <param name="child">The child</param>
        public void OnChildAdded(Guid parent, Guid child)
        {
            // Any failure while forwarding the added child is rethrown as
            // TopologyValidateAddException carrying the DTM id.
            try
            {
                var subTopology = SubTopology;
                // Looks up type info by parent id, in the same way as ValidateAddChild.
                subTopology.EndChildAdded(subTopology.BeginChildAdded(LookupChildTypeInfo(parent), parent, child, null, null));
            }
            catch (Exception ex)
            {
                throw new TopologyValidateAddException(this, DtmId, TopologyResources.Topology043, ex);
            }
        }

        /// <summary>
        /// Forwards the ChildRemoved event to the communication channel.
        /// </summary>
        /// <param name="child">The child</param>
        public void OnChildRemoved(Guid child)
        {
            // Failures while forwarding the removed child are wrapped with a message that names
            // the channel id.
            try
            {
                var subTopology = SubTopology;
                subTopology.EndChildRemoved(subTopology.BeginChildRemoved(child, null, null));
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, TopologyResources.Topology021, ChannelId);
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }
        }




        /// <summary>
        /// Forwards the ChildRepositioned event to the communication channel.
        /// </summary>
        /// <param name="childId">The syntop node id of the communication channel</param>
        /// <param name="newParentId">Syntop node id of the new parent</param>
        public void OnChildRepositioned(Guid childId, Guid newParentId)
        {
            // Failures while forwarding the reposition are wrapped with a message that names the
            // channel id.
            try
            {
                var subTopology = SubTopology;
                subTopology.EndChildRepositioned(subTopology.BeginChildRepositioned(childId, newParentId, null, null));
            }
            catch (Exception ex)
            {
                var message = string.Format(CultureInfo.InvariantCulture, TopologyResources.Topology042, ChannelId);
                throw RuntimeFrameException.GetCausalException(this, message, ex);
            }

        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Finalizes an instance of the <see cref="CommChannelContainerFdt3" /> class.
        /// </summary>
        [SuppressMessage("Microsoft.Reliability", "CA2006:UseSafeHandleToEncapsulateNativeResources")]
        ~CommChannelContainerFdt3()
        {
            // An exception must not leave a finalizer, so anything thrown from Dispose(false) is
            // swallowed.
            try
            {
                Dispose(false);
            }
            catch (Exception)
            {
                /* finalizer so just suppress */
            }
        }

        /// <summary>
        /// Occurs when the object is disposed.
        /// </summary>
        public event CommChannelContainerDisposed Disposed
        {
            // Lock-free subscribe: combine with the current delegate and publish it only if no
            // other thread changed the field in the meantime; otherwise retry with the newer
            // value.
            add
            {
                var current = m_disposingHandler;
                CommChannelContainerDisposed previous;
                do
                {
                    previous = current;
                    var combined = (CommChannelContainerDisposed)Delegate.Combine(previous, value);
                    current = System.Threading.Interlocked.CompareExchange(ref m_disposingHandler, combined, previous);
                }
                while (current != previous);
            }
            // Lock-free unsubscribe on the same compare-and-retry loop as add.
            remove
            {
                var current = m_disposingHandler;
                CommChannelContainerDisposed previous;
                do
                {
                    previous = current;
                    var reduced = (CommChannelContainerDisposed)Delegate.Remove(previous, value);
                    current = System.Threading.Interlocked.CompareExchange(ref m_disposingHandler, reduced, previous);
                }
                while (current != previous);
            }
        }

        /// <summary>
        /// Disposes resources associated with this instance.
        /// </summary>
        /// <remarks>
        /// Implementers should use <see cref="Dispose(bool)"/> for cleanup instead.
        /// </remarks>
        [SuppressMessage("Microsoft.Usage", "CA1816:CallGCSuppressFinalizeCorrectly", Justification = "Somewhere in stack, we need dispose to broadcast the message over the channel. If CTE is thrown here, it would prevent reaching to this point. So suppress it over here")]
        public void Dispose()
        {
            // Dispose(true) runs before SuppressFinalize, so an exception thrown from Dispose
            // leaves the finalizer registered.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion

        #region protected methods
        /// <summary>
        ///     Initializes the specified channel.
        /// </summary>
        /// <param name="channel">The channel.</param>
        protected void InitializeCommunicationChannel(ICommunicationChannel channel)
        {
            // The channel is assigned before the protocols are read, so SubTopology can be used
            // once this returns.
            m_communicationChannel = channel;
            SetSupportedBusProtocols(channel.SupportedProtocols.ToBusProtocolCollection());
        }

        /// <summary>
        ///     Releases unmanaged and - optionally - managed resources
        /// </summary>
        /// <param name="disposing">
        ///     <c>true</c> to release both managed and unmanaged resources; <c>false</c> to
        ///     release only unmanaged resources.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            // Disposed subscribers are notified on both paths, including from the finalizer with
            // disposing false.
            m_disposingHandler?.Invoke(this);
        }

        protected abstract string GetDtmId();

        protected abstract string GetDtmSystemGuiLabel();

        protected abstract void LogChannelEvent(LogEventTypeEnum type, string message, params object[] parameters);

        private TypeInfo LookupChildTypeInfo(Guid childDeviceId)
        {
            // Resolves the interop manager from the IoC container on every call; it must be
            // registered before any add validation or add event.
            return IocContainer.Resolve<IDtmInteropManagerFdt3>().GetFdt3TypeInfo(childDeviceId);
        }
        #endregion
    }
}
