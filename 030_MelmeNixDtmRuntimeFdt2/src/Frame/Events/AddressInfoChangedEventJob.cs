/*
 * A queued job that forwards a change of one DTM's device addresses to every parent DTM instance
 * in the project topology. ExecuteImpl finds the DTM's topology node, walks its parent nodes and
 * calls OnAddressInfoChanged on each parent whose project entry is an FDT 2 list item. Any
 * exception is caught and logged through the topology's event logging aspect when one exists, so
 * it never escapes to the worker thread. Cleanup drops the project reference after the queue has
 * collected the result.
 */
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;
using System.Globalization;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Events
{
    /// <summary>
    /// Job for calling the OnDeviceAddressChanged() function in its own worker thread
    /// </summary>
    internal class AddressInfoChangedEventJob : AsynchronousCallbackJob
    {
        #region constructor

        /// <summary>
        /// The dispatcher passes the emitter DTM tag as deviceDtmTag; dtmTag is the DTM whose
        /// addresses changed and is also handed to the base class.
        /// </summary>
        public AddressInfoChangedEventJob(IBaseAspects baseAspects,
            Guid dtmTag,
            Guid deviceDtmTag,
            Fdt.FdtList<Fdt.IdReference> deviceAddresses,
            IDtmRuntimeProject dtmRuntimeProject)
            : base(baseAspects, dtmTag)
        {
            if (dtmRuntimeProject == null)
            {
                // Only the project is checked; a null address list is stored and forwarded as is.
                throw new ArgumentNullException(nameof(dtmRuntimeProject));
            }
            _dtmTag = dtmTag;
            _dtmRuntimeProject = dtmRuntimeProject;
            _deviceAddresses = deviceAddresses;
            _deviceDtmTag = deviceDtmTag;
        }
        #endregion

        #region IAsynchronousCallbackJob Members

        /// <inheritdoc />
        protected override void ExecuteImpl()
        {
            try
            {
                #region Get child nodes of denoted DTM
                // When no topology node is found for the tag, the job ends without informing
                // anyone.
                ITopologyNode topologyNode = this.GetChildNode(this._dtmRuntimeProject, this._dtmTag);
                if (topologyNode == null)
                {
                    return;
                }
                #endregion

                #region Run through all parent nodes
                var parentNodeCollection = topologyNode.ParentNodes;

                if (parentNodeCollection != null)
                {
                    foreach (var parentNode in parentNodeCollection)
                    {
                        // Parent entries are looked up by node id; as gives null for entries that
                        // are not FDT 2 list items.
                        IDtmRuntimeListItemFdt2 dtmRuntimeListItemFdt2 =
                            _dtmRuntimeProject.DTMs [parentNode.NodeID] as IDtmRuntimeListItemFdt2;

                        // Inform parent Dtm, only if the corresponding parent DTM instance has been created.
                        if (dtmRuntimeListItemFdt2 != null)
                        {
                            // Both the changed DTM's tag and the emitter tag reach the parent
                            // together with the address list.
                            dtmRuntimeListItemFdt2.OnAddressInfoChanged(_dtmTag,
                                _deviceDtmTag,
                                _deviceAddresses);
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // The project may already be null here if cleanup has run; in that case, or when
                // no logging aspect exists, the exception is dropped.
                if (_dtmRuntimeProject != null)
                {
                    var runtimeTopology = _dtmRuntimeProject.RuntimeTopology;
                    if (runtimeTopology?.EventLoggingAspect != null)
                    {
                        // The resource message is formatted with the invariant culture and the
                        // exception text, and the exception is also passed to the log.
                        var errorString = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.AddressInfoChangedEventJobExceptionWhileForwardingNotificationToParent, ex);
                        runtimeTopology.EventLoggingAspect.LogEvent(LogEventTypeEnum.UnknownException, InternalModuleInfo.ModuleName, errorString, ex);
                    }
                }
            }
        }

        /// <inheritdoc />
        protected override object GetResultImpl()
        {
            // This job produces no value, so the queue's GetResult yields null.
            return null;
        }

        /// <inheritdoc />
        protected override void CleanupImpl()
        {
            // Called by the queue after the result has been read, releasing the project reference
            // held by the job.
            this._dtmRuntimeProject = null;
        }
        #endregion
        #region Private Fields

        private Guid _deviceDtmTag;
        private Fdt.FdtList<Fdt.IdReference> _deviceAddresses;
        private Guid _dtmTag;
        private IDtmRuntimeProject _dtmRuntimeProject;
        #endregion
    }
}
