/*
 * Turns change notifications about DTMs into jobs on a shared CallbackQueue, so parent DTMs are
 * informed on worker threads instead of the caller's thread. Each Add method builds an event job
 * carrying this dispatcher as its aspects, the relevant tags and the project. It enqueues the job
 * with CallJobInfoChangeCompleted as completion callback and returns at once without waiting.
 * After Dispose has set the disposing flag, new requests are dropped without notice. The
 * completion callback collects each job's result, which also removes the job from the per-DTM
 * bookkeeping that HasRunningCallbackJob reads.
 */
using MelmeNix.DtmRuntime.Fdt2.Frame.Events;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    /// <summary>
    /// Event Dispatcher for FDT 2.0
    /// </summary>
    internal class EventDispatcherFdt2 : BaseAspectsFdt2, IEventDispatcherFdt2, IDisposable
    {
        /// <summary>
        /// Supplied by the caller, but Dispose both stops and disposes it, so it ends when this
        /// dispatcher does.
        /// </summary>
        private readonly CallbackQueue _callbackQueue;
        private readonly IDtmRuntimeProject _dtmRuntimeProject;
        /// <summary>
        /// Set only in Dispose and checked at the start of each Add method.
        /// </summary>
        private bool _isDisposing;

        /// <summary>
        /// Public ctor
        /// </summary>
        /// <param name="baseAspects">aspects</param>
        public EventDispatcherFdt2 (IBaseAspects baseAspects, CallbackQueue callbackQueue, IDtmRuntimeProject dtmRuntimeProject) : base (baseAspects)
        {
            _callbackQueue = callbackQueue;
            _dtmRuntimeProject = dtmRuntimeProject;
        }

        /// <inheritdoc />
        public void AddInformParentDeviceAddressesChangedJob (Guid dtmTag, Guid emitterDtmTag, Fdt.FdtList<Fdt.IdReference> deviceAddresses)
        {
            // Requests that arrive after Dispose are ignored rather than enqueued on a stopped
            // queue.
            if (this._isDisposing)
            {
                return;
            }
            // The dispatcher passes itself as base aspects, since it derives from BaseAspectsFdt2;
            // the emitter tag becomes the job's device tag.
            AddressInfoChangedEventJob addressInfoChangedEventJob = new AddressInfoChangedEventJob (this, dtmTag, emitterDtmTag, deviceAddresses, _dtmRuntimeProject);
            // The returned IAsyncResult is discarded; the result is collected in the completion
            // callback instead.
            _callbackQueue.AddJob (addressInfoChangedEventJob, CallJobInfoChangeCompleted, null);
        }

        /// <inheritdoc />
        public void AddInformParentNetworkDataItemsChangedJob (Guid dtmTag, Guid emitterDtmTag, Fdt.FdtList<Fdt.IdReference> networkDataItemChanged)
        {
            if (this._isDisposing)
            {
                return;
            }
            // Same pattern as the address change: the DTM tag, the emitter tag and the changed
            // items go to the job.
            NetworkDataInfoChangedEventJob networkDataInfoChangedEventJob = new NetworkDataInfoChangedEventJob (this, dtmTag, emitterDtmTag, networkDataItemChanged, _dtmRuntimeProject);
            _callbackQueue.AddJob (networkDataInfoChangedEventJob, CallJobInfoChangeCompleted, null);
        }

        /// <inheritdoc />
        public void AddInformParentInstanceDataInfoChangedJob (Guid dtmTag, Fdt.FdtList<Fdt.IdReference> instanceDataIdRefs)
        {
            if (this._isDisposing)
            {
                return;
            }
            // This notification has no emitter tag; only the DTM's own tag and the changed
            // references are passed.
            InstanceDataInfoChangedEventJob instanceDataInfoChangedJob = new InstanceDataInfoChangedEventJob (this, dtmTag, instanceDataIdRefs, _dtmRuntimeProject);
            _callbackQueue.AddJob (instanceDataInfoChangedJob, CallJobInfoChangeCompleted, null);
        }

        /// <inheritdoc />
        public void AddInformParentInstanceDataValueChangedJob (Guid dtmTag, Fdt.FdtList<Fdt.IdReference> instanceDataValuesChanged)
        {
            if (this._isDisposing)
            {
                return;
            }
            // Same as the info change above, but for changed instance data values.
            InstanceDataValueChangedEventJob deviceDataValueChangedEventJob = new InstanceDataValueChangedEventJob (this, dtmTag, instanceDataValuesChanged, _dtmRuntimeProject);
            _callbackQueue.AddJob (deviceDataValueChangedEventJob, CallJobInfoChangeCompleted, null);
        }

        /// <inheritdoc />
        public void AddInformParentDeviceDataInfoChangedJob (Guid dtmTag, Fdt.FdtList<Fdt.IdReference> deviceDataChanged)
        {
            if (this._isDisposing)
            {
                return;
            }
            // Device data changes also carry only the DTM's own tag.
            DeviceDataInfoChangedEventJob deviceDataInfoChangedEventJob = new DeviceDataInfoChangedEventJob (this, dtmTag, deviceDataChanged, _dtmRuntimeProject);
            _callbackQueue.AddJob (deviceDataInfoChangedEventJob, CallJobInfoChangeCompleted, null);
        }

        /// <inheritdoc />
        public void AddInformParentProcessDataInfoChangedJob (Guid dtmTag, Guid emitterDtmTag, Fdt.FdtList<Fdt.IdReference> channelsChanged)
        {
            if (this._isDisposing)
            {
                return;
            }
            // Process data changes carry the emitter tag, like address and network data changes.
            ProcessDataInfoChangedEventJob processDataInfoChangedEventJob = new ProcessDataInfoChangedEventJob (this, dtmTag, emitterDtmTag, channelsChanged, _dtmRuntimeProject);
            _callbackQueue.AddJob (processDataInfoChangedEventJob, CallJobInfoChangeCompleted, null);
        }

        /// <inheritdoc />
        public void AddIGeneralChildDataChangedJob (Guid deviceDtmTag, IDtmContainer parentContainer)
        {
            // The same disposing guard as the other Add methods, written as a positive check.
            if (!_isDisposing)
            {
                // This job receives the parent container directly instead of the runtime project.
                GeneralChildDataChangedEventJob generalChildDataChangedEventJob = new GeneralChildDataChangedEventJob (this,
                    deviceDtmTag,
                    parentContainer);
                _callbackQueue.AddJob (generalChildDataChangedEventJob, CallJobInfoChangeCompleted, null);
            }
        }

        /// <inheritdoc />
        public bool HasRunningCallbackJob (Guid dtmTag)
        {
            // True from the moment a job for the tag is added until its result has been collected
            // in CallJobInfoChangeCompleted.
            return _callbackQueue.HasRunningCallbackJob (dtmTag);
        }

        /// <summary>
        /// Process the result
        /// </summary>
        /// <param name="iAsyncResult">The i asynchronous result.</param>
        private void CallJobInfoChangeCompleted (IAsyncResult iAsyncResult)
        {
            // GetResult waits for completion, removes the job from the executing and per-DTM sets
            // and calls its cleanup. The returned value is discarded.
            _callbackQueue.GetResult (iAsyncResult);
        }

        #region IDisposable Members

        /// <summary>
        /// Performs application-defined tasks associated with freeing, releasing, or resetting unmanaged resources.
        /// </summary>
        public void Dispose ()
        {
            // The flag is set before stopping, so Add calls made afterwards no longer enqueue.
            _isDisposing = true;
            // Stop signals the worker thread and joins it; Dispose then closes the events that
            // thread waits on, so the order matters.
            _callbackQueue.Stop ();
            _callbackQueue.Dispose ();
        }
        #endregion
    }
}
