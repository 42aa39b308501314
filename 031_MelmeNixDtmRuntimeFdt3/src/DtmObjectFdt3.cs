/*
 * Wraps a device type's static function provider so that callers can run one of its described
 * functions asynchronously and learn of progress and completion through events. Execute checks the
 * function id and required arguments against the type's StaticFunctionInfo. It then creates and
 * initialises the provider object on first use, with a communication channel found through the
 * runtime topology, and starts the run. Only one run may be pending: _asyncExecutionResult marks
 * it, OnExecutionFinished clears it, and DoBeginExecute, CancelExecute and Dispose check it under
 * _syncObject. A scan result type and a small events class sit alongside.
 */
namespace MelmeNix.DtmRuntime.Fdt3
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Fdt;
    using Fdt.ClrExtension;
    using Fdt.Dtm;
    using Fdt.Dtm.Data;
    using Fdt.Dtm.EquipmentModel;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.Network;
    using Fdt.Dtm.UI;
    using Fdt.Frame;
    using MelmeNix.DtmInterop;
    using MelmeNix.DtmInterop.Interfaces;
    using MelmeNix.DtmRuntime.Fdt3.Frame;
    using MelmeNix.DtmRuntime.Fdt3.Resources;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Tools;
    using RuntimeFrame.Utilities.Common;
    using RuntimeFrame.Utilities.Common.Messaging;

    /// <summary>
    /// Holds either a list of scan infos with its state, or a failure exception; each constructor
    /// sets one of the two and leaves the other null.
    /// </summary>
    internal class ScanResultFdt3 : ScanResult, IScanResultFdt3
    {
        public ScanResultFdt3(FdtList<DeviceScanInfo> scanInfos, ScanResultStates state)
        {
            this.SetScanIfos(scanInfos);
            this.SetFailedReason(null);
            this.ResultState = state;
        }
        
        /// <summary>
        /// Failure form: ScanInfos is null and ResultState is always Failed, whatever the
        /// exception.
        /// </summary>
        public ScanResultFdt3(Exception failedReason)
        {
            this.SetScanIfos(null);
            this.SetFailedReason(failedReason);
            this.ResultState = ScanResultStates.Failed;
        }
        
        public FdtList<DeviceScanInfo> ScanInfos
        {
            get { return this._scanInfos; }
        }

        private void SetScanIfos(FdtList<DeviceScanInfo> scanInfos)
        {
            this._scanInfos = scanInfos;
        }

        public Exception FailedReason
        {
            get { return this._failedReason; }
        }

        private void SetFailedReason(Exception failedReason)
        {
            this._failedReason = failedReason;
        }

        private FdtList<DeviceScanInfo> _scanInfos;
        
        private Exception _failedReason;
    }

    /// <summary>
    /// Each On* method copies the delegate to a local before the null check, so a handler removed
    /// on another thread between the check and the call cannot cause a call through null.
    /// </summary>
    internal class StaticFunctionEventsFdt3 : IStaticFunctionEventsFdt3
    {
        public event DisposedEventHandler Disposed;

        public event StaticFunctionProgressEventHandlerFdt3 StaticFunctionProgress;

        public event StaticFunctionFinishedEventHandlerFdt3 StaticFunctionFinished;

        public void OnDisposed(object sender)
        {
            var handler = this.Disposed;
            if (handler != null)
            {
                handler(sender);
            }
        }

        public void OnStaticFunctionProgress(object sender, Guid tag, ProgressInfo progressInfo)
        {
            var handler = this.StaticFunctionProgress;
            if (handler != null)
            {
                handler(sender, tag, progressInfo);
            }
        }

        public void OnStaticFunctionFinished(object sender, Guid tag, int operationTicket, AsyncOperationResult<FunctionResult> result)
        {
            var handler = this.StaticFunctionFinished;
            if (handler != null)
            {
                handler(sender, tag, operationTicket, result);
            }
        }
    }

    internal class StaticFunctionProxyFdt3 : BaseAspectsFdt3, IDisposable, IStaticFunctionProxyFdt3
    {
        /// <summary>
        /// _staticFunctionInfo may be null here; Execute checks it. The new Guid identifies this
        /// proxy in every event it raises, in its trace callback and in Init.
        /// </summary>
        public StaticFunctionProxyFdt3(IBaseAspects baseAspects, IDtmRuntimeListItemFdt3 dtmRuntimeListItem, FdtList<NetworkDataItem> networkDataItems)
            : base(baseAspects)
        {
            this._dtmRuntimeListItem = dtmRuntimeListItem;
            this._typeInfoProvider = this._dtmRuntimeListItem.TypeInfoProviderFdt3;
            this._staticFunctionInfo = this._typeInfoProvider.StaticFunctionInfo;
            this._networkDataItems = networkDataItems;
            this._events = new StaticFunctionEventsFdt3();
            this._staticFunctionTag = Guid.NewGuid();
            this._syncObject = new object();
        }

        Guid IStaticFunctionProxyFdt3.StaticFunctionTag
        {
            get { return this._staticFunctionTag; }
        }

        StaticFunctionInfo IStaticFunctionProxyFdt3.StaticFunctionInfo
        {
            get { return this._staticFunctionInfo; }
        }

        IStaticFunctionEventsFdt3 IStaticFunctionProxyFdt3.Events
        {
            get { return this._events; }
        }

        void IStaticFunctionProxyFdt3.Execute(int functionId, FdtList<FunctionArgument> inputParameters)
        {
            var ticket = functionId;

            // A type without static function items is rejected before any provider object is
            // created.
            if (this._staticFunctionInfo == null || this._staticFunctionInfo.StaticFunctionItems == null)
            {
                throw new NotSupportedException(TopologyResources.Topology026);
            }

            var item = this._staticFunctionInfo.StaticFunctionItems.FirstOrDefault(f => f.FunctionId == ticket);
            if (item == null)
            {
                throw new ArgumentException(TopologyResources.Topology008, "functionId");
            }

            // Verification runs before GetInputParameters, so a call missing a required argument
            // fails with Topology007 and never reaches object creation.
            if (!this.VerifyInputParameters(item.InputParameters, inputParameters))
            {
                throw new ArgumentException(TopologyResources.Topology007, "inputParameters");
            }

            FdtList<FunctionArgument> inputParams;

            try
            {
                inputParams = this.GetInputParameters(item.InputParameters, inputParameters);
            }
            catch (ArgumentException exception)
            {
                // An ArgumentException from building the list is rethrown with the parameter name
                // and the original as inner exception.
                throw new ArgumentException(TopologyResources.Topology005, "inputParameters", exception);
            }

            // DoBeginExecute calls into _staticFunctionObject, so the object must exist and be
            // initialised first.
            this.EnsureInteraceObject();

            this.DoBeginExecute(item, inputParams);
        }

        /// <summary>
        /// Only valid while a run is pending; the stored async result tells the provider which run
        /// to cancel.
        /// </summary>
        void IStaticFunctionProxyFdt3.CancelExecute()
        {
            lock (this._syncObject)
            {
                if (this._asyncExecutionResult == null)
                {
                    throw new InvalidOperationException(TopologyResources.Topology019);
                }

                this._staticFunctionObject.CancelExecute(this._asyncExecutionResult);
            }
        }

        /// <summary>
        /// Refuses to dispose while a run is pending. The release is synchronous: EndRelease is
        /// called at once on the result of BeginRelease. The object is then disposed and Disposed
        /// is raised, but only if an object had been created. The channel proxy is disposed in
        /// either case.
        /// </summary>
        void IDisposable.Dispose()
        {
            lock (this._syncObject)
            {
                if (this._asyncExecutionResult != null)
                {
                    throw new InvalidOperationException(TopologyResources.Topology004);
                }

                if (this._staticFunctionObject != null)
                {
                    LogEvent(LogEventTypeEnum.Information, string.Format(TopologyResources.Topology003, this._staticFunctionTag));
                    var rslt = this._staticFunctionObject.BeginRelease(null, null, null);
                    this._staticFunctionObject.EndRelease(rslt);

                    this.DoReleaseInterfaceObject();
                    this._events.OnDisposed(this);
                    this._staticFunctionObject = null;
                }

                if (this._channelProxy !=null)
                {
                    (this._channelProxy as IDisposable)?.Dispose();
                    this._channelProxy = null;
                }
            }
        }

        /// <summary>
        /// Creation happens under the lock and returns early when an object already exists; Init
        /// runs outside the lock. If Init or the channel lookup throws, the catch drops both the
        /// object and the channel, so the next Execute starts over.
        /// </summary>
        private void EnsureInteraceObject()
        {
            TraceEventType fdt3TraceLevel;
            IDtmRuntimeTopologyNode dtmNode;
            string channeId;
            ICommChannelContainer commChannel;
            lock (this._syncObject)
            {
                if (this._staticFunctionObject != null)
                {
                    return;
                }
                LogEvent(LogEventTypeEnum.Information, "Creating static function object.");
                var dtmObjectLoadingInfo = new DtmObjectLoadingInfo
                    {
                        DtmTypeId = this._typeInfoProvider.DtmTypeId,
                        DtmRootPath = this._typeInfoProvider.DtmRootPath,
                        DtmObjectRef = this._staticFunctionInfo.StaticFunctionProviderRef
                    };
                this._staticFunctionObject = this.IocContainer.Resolve<IObjectLoader>(true).CreateStaticFunctionProxy(dtmObjectLoadingInfo);
            }

            if (this._traceObject == null)
            {
                // The trace callback is made once and kept, so a re-created object gets the same
                // callback.
                this._traceObject = new TraceCallback(this, GuidConverter.GuidToString(this._staticFunctionTag));
            }
            LogEvent(LogEventTypeEnum.Information, string.Format("Initializing static function object {0}.", this._staticFunctionTag));

            try
            {
                fdt3TraceLevel = InternalFactoryFdt3.GetFdt3TraceLevel(this.Settings, TraceEventType.Information); 
                var dtmRuntimeTopology = this.IocContainer.Resolve<IDtmRuntimeTopology>(true);
                var currentDtmNode = dtmRuntimeTopology.FindNode(this._dtmRuntimeListItem.SystemTag);
                // The first parent node is taken as the one that owns the channel; a node with no
                // parent throws here, which the catch below turns into a release of the new
                // object.
                dtmNode = (IDtmRuntimeTopologyNode)currentDtmNode.ParentNodes[0];
                channeId = currentDtmNode.GetCommChannelID(dtmNode.NodeID);
                commChannel = dtmRuntimeTopology.GetCommunicationChannel(dtmNode, this._dtmRuntimeListItem.DTMID, channeId);
                this._channelProxy = IocContainer.Resolve<IDtmInteropManagerFdt3>(true).GetFdt3Channel(commChannel, this._dtmRuntimeListItem.SystemTag);
                // Only the first address info of the list item is passed to the provider.
                this._staticFunctionObject.Init(this._staticFunctionTag, this._typeInfoProvider.DtmRootPath, this._traceObject, fdt3TraceLevel, this._channelProxy,
                                                this._dtmRuntimeListItem.AddressInfos[0], this._networkDataItems);
            }
            catch
            {
                // An object that was not initialised is not kept, so the next Execute creates and
                // initialises it again.
                lock (this._syncObject)
                {
                    this.DoReleaseInterfaceObject();
                    (this._channelProxy as IDisposable)?.Dispose();
                    this._channelProxy = null;
                }
                // A bare throw keeps the original exception and stack for the caller of Execute.
                throw;
            }
        }

        /// <summary>
        /// The field is cleared even when the object does not implement IDisposable.
        /// </summary>
        private void DoReleaseInterfaceObject()
        {
            var disposable = this._staticFunctionObject as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
            this._staticFunctionObject = null;
        }

        /// <summary>
        /// BeginExecute runs inside the lock so that a completion callback on another thread waits
        /// until the pending result has been stored, and then clears it. A second Execute while a
        /// run is pending throws Topology030.
        /// </summary>
        private void DoBeginExecute(StaticFunctionDescription item, FdtList<FunctionArgument> inputParams)
        {
            lock (this._syncObject)
            {
                if (this._asyncExecutionResult != null)
                {
                    throw new InvalidOperationException(TopologyResources.Topology030);
                }

                var functionId = item.FunctionId;
                // The function id is passed as the async state; OnExecutionFinished reads it back
                // as the operation ticket.
                var asyncResult = this._staticFunctionObject.BeginExecute(functionId, inputParams, this.OnExecutionProgress, this.OnExecutionFinished, functionId);
                // A run that finished inside BeginExecute has already cleared the pending state.
                if (!asyncResult.CompletedSynchronously)
                    this._asyncExecutionResult = asyncResult;
            }
        }

        /// <summary>
        /// True when the descriptions are null, or when every non-optional description has an
        /// argument with the same Id. Example: descriptions A (required) and B (optional), with
        /// inputs [B], returns false; with inputs [A] it returns true; with inputs null it returns
        /// true only if no description is required.
        /// </summary>
        private bool VerifyInputParameters(IEnumerable<FunctionArgumentDescription> argumentDescriptions, FdtList<FunctionArgument> inputParameters)
        {
            if (argumentDescriptions == null)
            {
                return true;
            }
            return argumentDescriptions.Where(f => !f.IsOptional).All(f => inputParameters?.Exists(i => i.Id == f.Id) ?? false);
        }

        /// <summary>
        /// For each required description with no matching argument, the description's default value
        /// is appended to the caller's list, or Topology005 is thrown when there is no default. The
        /// caller's arguments are then copied into a new list. Because the new list is empty while
        /// the filter is evaluated, every argument is copied, including any with duplicate ids.
        /// Inputs [A, B] give a new list [A, B]. A null or empty result is returned as null.
        /// </summary>
        private FdtList<FunctionArgument> GetInputParameters(IEnumerable<FunctionArgumentDescription> argumentDescriptions, FdtList<FunctionArgument> inputParameters)
        {
            var inputParamsList = new FdtList<FunctionArgument>();
            if (argumentDescriptions != null)
            {
                foreach (var mandatory in argumentDescriptions.Where(f => !f.IsOptional && !inputParameters.Exists(inputParameter => inputParameter.Id == f.Id)).ToList())
                {
                    if (string.IsNullOrEmpty(mandatory.DefaultValue))
                    {
                        throw new ArgumentException(string.Format(TopologyResources.Topology005, mandatory.Id, mandatory.Label));
                    }

                    inputParameters.Add(new FunctionArgument(mandatory.Id, mandatory.DefaultValue));
                }
            }

            if (inputParameters != null)
            {
                var inputParamsLeft = inputParameters.Where(ip => !inputParamsList.Exists(ipl => ipl.Id == ip.Id)).ToList();
                inputParamsList.AddRange(inputParamsLeft);
            }

            if (inputParamsList.Count == 0)
            {
                return null;
            }
            return inputParamsList;
        }

        /// <summary>
        /// Progress is forwarded with this proxy's tag; the user data is not used.
        /// </summary>
        private void OnExecutionProgress(ProgressInfo progressInfo, object userData)
        {
            this._events.OnStaticFunctionProgress(this, this._staticFunctionTag, progressInfo);
        }

        /// <summary>
        /// Runs under the lock so it cannot interleave with CancelExecute or Dispose, and handlers
        /// of StaticFunctionFinished are called while the lock is held. A cancellation is reported
        /// as an empty result and an FdtException as a result holding the exception. Any other
        /// exception propagates, but the finally block still clears the pending run.
        /// </summary>
        private void OnExecutionFinished(IAsyncResult ar)
        {
            lock (this._syncObject)
            {
                // The async state is the boxed function id set in DoBeginExecute, so this cast
                // matches it.
                var operationTicket = (int)ar.AsyncState;
                try
                {
                    var rslt = new AsyncOperationResult<FunctionResult>(this._staticFunctionObject.EndExecute(ar));
                    this._events.OnStaticFunctionFinished(this, this._staticFunctionTag, operationTicket, rslt);
                }
                catch (FdtOperationCancelledException)
                {
                    var rslt = new AsyncOperationResult<FunctionResult>();
                    this._events.OnStaticFunctionFinished(this, this._staticFunctionTag, operationTicket, rslt);
                }
                catch (FdtException exception)
                {
                    var rslt = new AsyncOperationResult<FunctionResult>(exception);
                    this._events.OnStaticFunctionFinished(this, this._staticFunctionTag, operationTicket, rslt);
                }
                finally
                {
                    this._asyncExecutionResult = null;
                }
            }
        }
        
        private readonly IDtmRuntimeListItemFdt3 _dtmRuntimeListItem;

        private readonly StaticFunctionEventsFdt3 _events;

        private readonly Guid _staticFunctionTag;

        private readonly ITypeInfoProviderFdt3 _typeInfoProvider;

        private readonly StaticFunctionInfo _staticFunctionInfo;

        private readonly FdtList<NetworkDataItem> _networkDataItems;

        /// <summary>
        /// Guards creation and release of _staticFunctionObject and every read and write of
        /// _asyncExecutionResult.
        /// </summary>
        private readonly object _syncObject;

        private ITrace _traceObject;

        /// <summary>
        /// Null until the first Execute, and null again after Dispose or a failed initialisation.
        /// </summary>
        private IStaticFunction2 _staticFunctionObject;

        /// <summary>
        /// Non-null only while a run started by DoBeginExecute has not finished asynchronously.
        /// </summary>
        private IAsyncResult _asyncExecutionResult;

        /// <summary>
        /// Obtained while initialising the provider object; disposed and cleared on a failed
        /// initialisation and in Dispose.
        /// </summary>
        private ICommunicationChannelProxy _channelProxy;
    }
}
