/*
 * A queued job that tells every parent DTM instance of a DTM that the DTM's device data
 * information has changed. ExecuteImpl resolves the DTM's topology node, walks its parents and
 * calls OnDeviceDataInfoChanged on each parent whose project entry is an FDT 2 list item. Parents
 * of other kinds are skipped. Exceptions are caught and logged through the topology's event
 * logging aspect when present. Cleanup drops the project reference.
 */
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;
using System.Globalization;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Events
{
    /// <summary>
    /// Job for calling the OnDeviceDataInfoChanged() function in its own worker thread
    /// </summary>
    internal class DeviceDataInfoChangedEventJob : AsynchronousCallbackJob
    {
        /// <summary>
        /// Unlike the address job there is no emitter tag; dtmTag both identifies the changed DTM
        /// and goes to the base class.
        /// </summary>
        public DeviceDataInfoChangedEventJob(IBaseAspects baseAspects,
            Guid dtmTag,
            Fdt.FdtList<Fdt.IdReference> deviceDataChanged,
            IDtmRuntimeProject dtmRuntimeProject)
            : base(baseAspects, dtmTag)
        {
            // The changed-data list is not checked and is forwarded even when null.
            if (dtmRuntimeProject == null)
            {
                throw new ArgumentNullException(nameof(dtmRuntimeProject));
            }
            _dtmTag = dtmTag;
            _deviceDataChanged = deviceDataChanged;
            _dtmRuntimeProject = dtmRuntimeProject;
        }

        #region AsynchronousCallbackJob Members

        /// <inheritdoc />
        protected override void ExecuteImpl()
        {
            try
            {
                #region Get child nodes of denoted DTM
                ITopologyNode childNode = this.GetChildNode(this._dtmRuntimeProject,
                    this._dtmTag);

                // No node for the tag means there are no parents to inform, so the job ends
                // quietly.
                if (childNode == null)
                {
                    return;
                }
                #endregion

                #region Inform all parent nodes
                var parentNodes = childNode.ParentNodes;

                if (parentNodes != null)
                {
                    foreach (var parentNode in parentNodes)
                    {
                        // as yields null for entries that are not FDT 2 items, and these are
                        // skipped below.
                        IDtmRuntimeListItemFdt2 dtmRuntimeListItemFdt2 = _dtmRuntimeProject.DTMs [parentNode.NodeID] as IDtmRuntimeListItemFdt2;

                        if (dtmRuntimeListItemFdt2 != null)
                        {
                            // Each qualifying parent gets the changed DTM's tag and the same list
                            // of references.
                            dtmRuntimeListItemFdt2.OnDeviceDataInfoChanged(_dtmTag,
                                _deviceDataChanged);
                        }
                    }
                }
                #endregion
            }
            catch (Exception ex)
            {
                // When the project is already null or no logging aspect exists, the exception is
                // dropped.
                if (_dtmRuntimeProject != null)
                {
                    var runtimeTopology = _dtmRuntimeProject.RuntimeTopology;
                    if (runtimeTopology?.EventLoggingAspect != null)
                    {
                        var errorString = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DeviceDataInfoChangedEventJobExceptionWhileForwardingNotificationToParent, ex);
                        runtimeTopology.EventLoggingAspect.LogEvent(LogEventTypeEnum.UnknownException, InternalModuleInfo.ModuleName, errorString, ex);
                    }
                }
            }
        }

        /// <inheritdoc />
        protected override object GetResultImpl()
        {
            // No value is produced, so the queue returns null to the completion callback.
            return null;
        }

        /// <inheritdoc />
        protected override void CleanupImpl()
        {
            // Releases the project reference once the queue has collected the result.
            _dtmRuntimeProject = null;
        }
        #endregion

        #region Private Fields

        private Guid _dtmTag;
        private Fdt.FdtList<Fdt.IdReference> _deviceDataChanged;
        private IDtmRuntimeProject _dtmRuntimeProject;
        #endregion
    }
}
