/*
 * Turns notifications about a child DTM's changed data into callback jobs and hands them to a
 * shared CallbackQueue. Each Add method builds one event job with the child's system tag, the
 * changed items and, for most kinds, the frame project. It queues the job with OnEventDispatched
 * as its completion callback, and that callback collects the result so the queue drops its
 * bookkeeping and cleans the job up. After Dispose, Add calls are ignored and the queue is stopped
 * and disposed.
 */
using System;
using Fdt;
using Fdt.Frame;
using Fdt.Frame.Ui;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.Fdt2Runtime.Frame.Events;
using MelmeNix.Runtime.Fdt2Runtime.Frame.Topology;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Callbacks;
using IFdt2Environment = MelmeNix.Runtime.Callbacks.IEnvironment;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame
{
    internal class EventDispatcher : BaseAspects, IDisposable
    {
        /// <summary>
        /// The queue is passed in, but this class stops and disposes it, so the dispatcher ends the
        /// queue's lifetime.
        /// </summary>
        private readonly CallbackQueue _callbackQueue;
        private readonly IFrameProject _frameProject;
        /// <summary>
        /// Set by Dispose; every Add method checks it first and queues nothing once it is true.
        /// </summary>
        private bool _isDisposed = false;

        public EventDispatcher(BaseAspects baseAspects, CallbackQueue callbackQueue, IFrameProject frameProject) : base(baseAspects)
        {
            _callbackQueue = callbackQueue;
            _frameProject = frameProject;
        }

        public void AddInformParentDeviceAddressesChangedJob(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses)
        {
            if (_isDisposed)
            {
                return;
            }

            AddressInfoChangedEventJob job = new AddressInfoChangedEventJob(
                this, 
                childDtmSystemTag, 
                protocolId, 
                changedDeviceAddresses, 
                _frameProject);

            // The returned IAsyncResult is not kept; the job's result is collected only through
            // OnEventDispatched.
            _callbackQueue.AddJob(job, OnEventDispatched, null);
        }

        public void AddInformParentNetworkDataItemsChangedJob(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            if (_isDisposed)
            {
                return;
            }

            NetworkDataInfoChangedEventJob job = new NetworkDataInfoChangedEventJob(
                this, 
                childDtmSystemTag, 
                protocolId, 
                changedNetworkDataItems, 
                _frameProject);

            _callbackQueue.AddJob(job, OnEventDispatched, null);
        }

        public void AddInformParentInstanceDataInfoChangedJob(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            if (_isDisposed)
            {
                return;
            }

            InstanceDataInfoChangedEventJob job = new InstanceDataInfoChangedEventJob(
                this, 
                childDtmSystemTag, 
                changedAccessbileData, 
                _frameProject);

            _callbackQueue.AddJob(job, OnEventDispatched, null);
        }

        public void AddInformParentInstanceDataValueChangedJob(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            if (_isDisposed)
            {
                return;
            }

            InstanceDataValueChangedEventJob job = new InstanceDataValueChangedEventJob(
                this, 
                childDtmSystemTag, 
                changedAccessbileData,
                _frameProject);

            _callbackQueue.AddJob(job, OnEventDispatched, null);
        }

        public void AddInformParentDeviceDataInfoChangedJob(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
        {
            if (_isDisposed)
            {
                return;
            }

            DeviceDataInfoChangedEventJob job = new DeviceDataInfoChangedEventJob(
                this, 
                childDtmSystemTag, 
                changedAccessbileData,
                _frameProject);

            _callbackQueue.AddJob(job, OnEventDispatched, null);
        }

        public void AddInformParentProcessDataInfoChangedJob(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
        {
            if (_isDisposed)
            {
                return;
            }

            ProcessDataInfoChangedEventJob job = new ProcessDataInfoChangedEventJob(
                this, 
                childDtmSystemTag, 
                protocolId,
                changedNetworkDataItems, 
                _frameProject);

            _callbackQueue.AddJob(job, OnEventDispatched, null);
        }

        public void AddIGeneralChildDataChangedJob(Guid childDtmSystemTag, Fdt2DtmContainer dtmContainer)
        {
            if (!_isDisposed)
            {
                // This job receives the DTM container instead of the frame project.
                GeneralChildDataChangedEventJob job = new GeneralChildDataChangedEventJob(this, childDtmSystemTag, dtmContainer);

                _callbackQueue.AddJob(job, OnEventDispatched, null);
            }
        }

        /// <summary>
        /// True while the queue holds any job for this tag between AddJob and GetResult, including
        /// jobs not yet started.
        /// </summary>
        public bool HasRunningCallbackJob(Guid dtmSystemTag)
        {
            return _callbackQueue.HasRunningCallbackJob(dtmSystemTag);
        }

        private void OnEventDispatched(IAsyncResult asyncResult)
        {
            // Collecting the result removes the job from the queue's tables, discards the value,
            // cleans the job up and rethrows any exception the job recorded.
            _callbackQueue.GetResult(asyncResult);
        }

        public void Dispose()
        {
            // The flag is set first so later Add calls return early; Stop joins the worker loop
            // before Dispose closes the queue's wait handles.
            _isDisposed = true;
            _callbackQueue.Stop();
            _callbackQueue.Dispose();
        }
    }
}
