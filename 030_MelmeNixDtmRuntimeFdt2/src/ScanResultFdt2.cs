/*
 * Holds the outcome of a device scan, and drives a DTM's static functions through a proxy and a
 * manager. A caller calls Execute on StaticFunction2ProxyFdt2, which looks up the function
 * description, validates and completes the input arguments, creates the function provider once,
 * and starts an asynchronous execution. Progress and completion come back through callbacks and
 * are raised as events on StaticFunctionEventsFdt2. One lock per proxy guards the provider and the
 * pending async result, so Dispose and a second Execute are refused while a run is active.
 * StaticFunctionManagerFdt2 keeps open proxies by tag and drops each one when its Disposed event
 * fires.
 */
using Fdt;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Network;
using Fdt.Frame;
using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.Runtime;


namespace MelmeNix.DtmRuntime.Fdt2 {

    /// <summary>
    /// Result of a scan: either a list of device scan infos with a caller-chosen state, or a
    /// failure carrying the exception that caused it.
    /// </summary>
    internal class ScanResultFdt2 : ScanResult, IScanResultFdt2 {

        #region Fields

        private FdtList<DeviceScanInfo> scanInfos;

        private System.Exception failedReason;

        #endregion Fields

        #region Constructors

        /// <summary>
        /// Success path: the failure reason is cleared, and the state is whatever the caller
        /// passes, so it is not forced to a success value.
        /// </summary>
        public ScanResultFdt2(FdtList<DeviceScanInfo> scanInfos, ScanResultStates resState) {
            SetScanInfos(scanInfos);
            SetFailedReason(null);
            ResultState = resState;
        }

        /// <summary>
        /// Failure path: ScanInfos stays null and the state is always Failed, so readers should
        /// check FailedReason or ResultState before using ScanInfos.
        /// </summary>
        public ScanResultFdt2(Exception failedReason) {
            SetScanInfos(null);
            SetFailedReason(failedReason);
            ResultState = ScanResultStates.Failed;
        }

        #endregion Constructors

        #region Properties

        public FdtList<DeviceScanInfo> ScanInfos {
            get { return this.scanInfos; }
        }

        private void SetScanInfos(FdtList<DeviceScanInfo> value) {
            this.scanInfos = value;
        }

        public Exception FailedReason {
            get { return this.failedReason; }
        }

        private void SetFailedReason(Exception value) {
            this.failedReason = value;
        }
        #endregion Properties

    }

    /// <summary>
    /// Proxy class providing access to a static function prepared by a DTM.
    /// </summary>
    internal class StaticFunction2ProxyFdt2 : BaseAspectsFdt2, IDisposable, IStaticFunction2ProxyFdt2 {

        #region Fields

        /// <summary>
        /// Source of the type info, the system tag, the DTM ID and the address infos used when the
        /// provider is created and initialised.
        /// </summary>
        private readonly IDtmRuntimeListItemFdt2 containerItem;

        private readonly StaticFunctionEventsFdt2 staticFunctionEvents;
        /// <summary>
        /// Random per-proxy identifier, passed to the provider's Init, to the trace callback and to
        /// every event, so listeners can tell proxies apart.
        /// </summary>
        private readonly Guid staticFunctionTag;

        private readonly ITypeInfoProviderFdt2 typeInfoProvider;

        /// <summary>
        /// Required for use of static function. Static function is opened (GetDeviceStaticFunction() called) when (after calling of this proxy Open()).
        /// Static function is closed (ReleaseDeviceStaticFunction() called) when (after calling this proxy Dispose()).
        /// </summary>
        private readonly StaticFunctionInfo staticFunctionInfo;

        /// <summary>
        /// Network topology handed unchanged to the provider's Init.
        /// </summary>
        private readonly FdtList<NetworkDataItem> topologyItems;

        /// <summary>
        /// Guards staticFunctionProvider and executeAsyncResult across Execute, CancelExecute,
        /// Dispose and the async completion callback.
        /// </summary>
        private object locker;

        /// <summary>
        /// Created on the first CreateProvider call and reused whenever the provider is created
        /// again.
        /// </summary>
        private ITrace selTrace;

        private IStaticFunction2 staticFunctionProvider;

        /// <summary>
        /// Non-null only while an execution is running; PerformExecute sets it and the finish
        /// callback clears it.
        /// </summary>
        private IAsyncResult executeAsyncResult;

        /// <summary>
        /// Channel obtained in CreateProvider and handed to the provider; Dispose disposes it and
        /// clears it.
        /// </summary>
        private ICommunicationChannelProxy staticCommunicationChannel;

        #endregion Fields

        #region Constructors

        public StaticFunction2ProxyFdt2(IBaseAspects baseAspects, IDtmRuntimeListItemFdt2 containerItem, FdtList<NetworkDataItem> topologyItems)
            : base(baseAspects) {
            this.containerItem = containerItem;
            this.typeInfoProvider = containerItem.TypeInfoProviderFdt2;
            this.staticFunctionInfo = typeInfoProvider.StaticFunctionInfo;

            this.topologyItems = topologyItems;

            this.staticFunctionEvents = new StaticFunctionEventsFdt2();
            this.staticFunctionTag = Guid.NewGuid();

            this.locker = new object();
        }

        #endregion Constructors

        #region Properties

        Guid IStaticFunction2ProxyFdt2.StaticFunctionTag { get { return this.staticFunctionTag; } }

        StaticFunctionInfo IStaticFunction2ProxyFdt2.StaticFunctionInfo { get { return this.staticFunctionInfo; } }

        IStaticFunctionEventsFdt2 IStaticFunction2ProxyFdt2.Events { get { return this.staticFunctionEvents; } }

        #endregion Properties

        #region Methods
        /// <summary>
        /// Checks run in order (function support, function ID, mandatory arguments, defaults for
        /// optional arguments), and the provider is created only after all of them pass, so a
        /// rejected call never loads a provider. The call returns once execution has started; the
        /// result comes later through the StaticFunctionFinished event.
        /// </summary>
        void IStaticFunction2ProxyFdt2.Execute(int functionId, FdtList<FunctionArgument> inputParameters) {
            int executeFunctionId = functionId; // copy in case of later concurrent access.

            if (this.staticFunctionInfo == null || this.staticFunctionInfo.StaticFunctionItems == null) {
                throw new NotSupportedException("Static function not supported.");
            }
            // The first description with a matching ID wins if several share it.
            StaticFunctionDescription sfd = this.staticFunctionInfo.StaticFunctionItems.FirstOrDefault((sfdi) => {
                return (sfdi.FunctionId == executeFunctionId);
            });
            if (sfd == null) {
                throw new ArgumentException("Static function not found.", "functionId");
            }

            if (!CheckInputParameters(sfd.InputParameters, inputParameters)) {
                throw new ArgumentException("Mandatory input parameters not found.", "inputParameters");
            }

            FdtList<FunctionArgument> inputParams;
            try {
                inputParams = PrepareInputParameters(sfd.InputParameters, inputParameters);
            } catch (ArgumentException aex) {
                throw new ArgumentException("Could not prepare input parameters.", "inputParameters", aex);
            }

            CreateProvider();
            PerformExecute(sfd, inputParams);
        }

        /// <summary>
        /// Cancellation is only requested here; the outcome still arrives through the finish
        /// callback, which reports a cancelled run as a result with no value.
        /// </summary>
        void IStaticFunction2ProxyFdt2.CancelExecute() {
            lock (locker) {
                if (this.executeAsyncResult == null) {
                    throw new InvalidOperationException("Execute is not active.");
                }
                staticFunctionProvider.CancelExecute(this.executeAsyncResult);
            }
        }


        /// <summary>
        /// Release runs synchronously by passing the Begin result straight to EndRelease. After
        /// that, the provider is disposed and Disposed is raised before the channel is disposed.
        /// Calling Dispose again after this does nothing, because both the provider and the channel
        /// are cleared.
        /// </summary>
        void IDisposable.Dispose() {
            lock (locker) {
                if (this.executeAsyncResult != null) {
                    throw new InvalidOperationException("Cannot dispose when async execute is in progress.");
                }

                if (this.staticFunctionProvider != null) {
                    LogEvent(LogEventTypeEnum.trace, string.Format("Releasing functions provider {0}", this.staticFunctionTag));

                    this.staticFunctionProvider.EndRelease(this.staticFunctionProvider.BeginRelease(null, null, null));

                    CloseProvider();

                    this.staticFunctionEvents.OnDisposed(this);

                    staticFunctionProvider = null; // Set to null only after OnDisposed handlers return to enable handlers to access provider (i.e., to read values).
                }

                if (this.staticCommunicationChannel != null) {
                    (staticCommunicationChannel as IDisposable)?.Dispose();
                    this.staticCommunicationChannel = null;
                }
            }
        }

        /// <summary>
        /// Only the null check and the loading run under the lock; the topology lookup, channel
        /// setup and Init run outside it. When a provider already exists, the method returns early
        /// and Init is not repeated, so a later Execute reuses the configured provider.
        /// </summary>
        private void CreateProvider() {
            string dtmRootPath;
            TraceEventType dtmLogLevel;
            ICommChannelContainer bcCommChannel;
            string relAddressSegmentID;
            IDtmRuntimeTopologyNode dtmNode;

            // Built-in (e.g., EquipmentCommissioningTest) static function appears twice in Device Topology.
            // Don't create additional instances.
            // Once disposed (normal case), the same instances is recreated.
            lock (locker) {
                if (staticFunctionProvider != null) {
                    return;
                }

                LogEvent(LogEventTypeEnum.trace, "Creating function provider");

                // The loader gets the DTM type, its root path, and the static function's object
                // reference from the type info.
                var loaderRequest = new DtmObjectLoadingInfo() {
                    DtmTypeId = typeInfoProvider.DtmTypeId,
                    DtmRootPath = typeInfoProvider.DtmRootPath,
                    DtmObjectRef = staticFunctionInfo.StaticFunctionProviderRef
                };

                staticFunctionProvider = IocContainer.Resolve<IObjectLoader>(true).CreateStaticFunction2Proxy(loaderRequest);

                dtmRootPath = loaderRequest.DtmRootPath; // We may be extending meaning to DTM directory path. Does not matter for static function.

            }

            if (selTrace == null) {
                selTrace = new MelmeNix.DtmRuntime.Fdt2.Frame.TraceCallback(this, GuidConverter.GuidToString(this.staticFunctionTag));
            }

            LogEvent(LogEventTypeEnum.trace, string.Format("Configuring Function Provider {0}", staticFunctionTag));

            dtmLogLevel = InternalFactoryFdt2.GetFdt2TraceLevel(this.Settings, TraceEventType.Verbose);

            // Proxy through network node instead of DTM node.
            var topology = IocContainer.Resolve<IDtmRuntimeTopology>(true);
            var netNode = topology.FindNode(containerItem.SystemTag);
            // The network node's first parent is taken as the DTM node, so the node found by
            // system tag needs at least one parent.
            dtmNode = (IDtmRuntimeTopologyNode) netNode.ParentNodes[0];
            // The channel ID is taken relative to that DTM node and is used to find the matching
            // communication channel in the topology.
            relAddressSegmentID = netNode.GetCommChannelID(dtmNode.NodeID);

            bcCommChannel = topology.GetCommunicationChannel(
                dtmNode, containerItem.DTMID, relAddressSegmentID);

            staticCommunicationChannel = IocContainer.Resolve<MelmeNix.DtmInterop.IDtmInteropManagerFdt2>(true).
                                GetFdt2Channel(bcCommChannel, containerItem.SystemTag);

            // Only the first address info of the container item is passed, so that list must not
            // be empty.
            staticFunctionProvider.Init(
                staticFunctionTag, dtmRootPath, selTrace, dtmLogLevel, staticCommunicationChannel,
                this.containerItem.AddressInfos[0], topologyItems);
        }

        /// <summary>
        /// Disposes the provider only when it implements IDisposable; the field is cleared either
        /// way.
        /// </summary>
        private void CloseProvider() {
            IDisposable providerAsDisposable = this.staticFunctionProvider as IDisposable;
            if (providerAsDisposable != null) {
                providerAsDisposable.Dispose();
            }
            staticFunctionProvider = null;
        }

        /// <summary>
        /// The function ID is passed as the async state, so the finish callback can read it back
        /// from AsyncState and report it.
        /// </summary>
        private void PerformExecute(StaticFunctionDescription sfd, FdtList<FunctionArgument> inputParams) {
            lock (locker) {
                if (this.executeAsyncResult != null) {
                    // Should not get here unless error in proxy code.
                    throw new InvalidOperationException("Execute is already in progress.");
                }
                var functionId = sfd.FunctionId;
                executeAsyncResult = staticFunctionProvider.BeginExecute(functionId, inputParams, AsyncProgress, AsyncFunctionFinishedCallback, functionId);
            }
        }


        /// <summary>
        /// Every non-optional description must have a supplied argument with the same ID. Example:
        /// required A and B, optional C, supplied {A} gives false, while supplied {A, B} gives
        /// true. When the descriptions are null the check passes, and when the supplied list is
        /// null any required description makes it fail.
        /// </summary>
        private bool CheckInputParameters(IEnumerable<FunctionArgumentDescription> fads, FdtList<FunctionArgument> suppFunArguments) {
            return (fads?.Where(fad => !fad.IsOptional)
                         .All(fad => suppFunArguments?.Exists(arg => arg.Id == fad.Id) ?? false) ?? true);
        }

        /// <summary>
        /// Fills in defaults for optional arguments the caller left out, then gathers the supplied
        /// and default arguments into a new list. Example: optional C with default "5" and supplied
        /// {A} adds C="5", so the list sent is {A, C="5"}.
        /// </summary>
        private FdtList<FunctionArgument> PrepareInputParameters(IEnumerable<FunctionArgumentDescription> fads, FdtList<FunctionArgument> suppFunArguments) {
            FdtList<FunctionArgument> suppFunArgs = suppFunArguments;
            FdtList<FunctionArgument> resultArgs = new FdtList<FunctionArgument>();

            // Check for extra input parameters provided by the other function. Create list of extra ones.
            if (fads != null) {
                // Only optional descriptions with no supplied argument of the same ID are picked.
                // ToList materialises the selection before the loop adds to suppFunArgs.
                foreach (var fad in fads.Where((fad) => { return (fad.IsOptional && ((!(suppFunArgs?.Exists((fa) => fa.Id == fad.Id) ?? false)))); }).ToList()) {
                    // An optional argument that was not supplied has to carry a default, because
                    // nothing else can fill it.
                    if (string.IsNullOrEmpty(fad.DefaultValue)) {
                        throw new ArgumentException(string.Format("Optional parameters requires non-empty default value. Parameter Id: {0}, label: {1}", fad.Id, fad.Label));
                    }
                    FunctionArgument fa = new FunctionArgument(fad.Id, fad.DefaultValue);
                    // When the caller passed no list, one is created, so defaults can still be
                    // sent.
                    if (suppFunArgs == null) {
                        suppFunArgs = new FdtList<FunctionArgument>();
                    }
                    suppFunArgs.Add(fa);
                }
            }

            // With created list of additional params, create complete list of params.
            if (suppFunArgs != null) {
                var extraParams = suppFunArgs.Where(arg => !resultArgs.Exists((fa) => fa.Id == arg.Id)).ToList();
                resultArgs.AddRange(extraParams);
            }

            // When nothing was supplied and no defaults were added, null is returned instead of an
            // empty list.
            if (resultArgs.Count == 0) {
                return null;
            }

            return resultArgs;
        }


        /// <summary>
        /// Forwards provider progress unchanged as a StaticFunctionProgress event tagged with this
        /// proxy.
        /// </summary>
        private void AsyncProgress(ProgressInfo status, object asyncState) {
            this.staticFunctionEvents.OnStaticFunctionProgress(this, this.staticFunctionTag, status);
        }

        /// <summary>
        /// Every outcome is reported through StaticFunctionFinished: a value on success, an empty
        /// result on cancellation, and the exception for other FDT errors. Exceptions of any other
        /// type skip the event. In all cases the finally block clears executeAsyncResult, which
        /// lets Dispose and a new Execute proceed.
        /// </summary>
        private void AsyncFunctionFinishedCallback(IAsyncResult asyncResult) {
            lock (locker) {
                var functionId = (int)asyncResult.AsyncState;
                try {
                    AsyncOperationResult<Fdt.Dtm.Functions.FunctionResult> res =
                        new AsyncOperationResult<Fdt.Dtm.Functions.FunctionResult>(this.staticFunctionProvider.EndExecute(asyncResult));
                    this.staticFunctionEvents.OnStaticFunctionFinished(this, this.staticFunctionTag, functionId, res);
                } catch (Fdt.FdtOperationCancelledException) {
                    AsyncOperationResult<Fdt.Dtm.Functions.FunctionResult> res = new AsyncOperationResult<Fdt.Dtm.Functions.FunctionResult>();
                    this.staticFunctionEvents.OnStaticFunctionFinished(this, this.staticFunctionTag, functionId, res);
                } catch (Fdt.FdtException ex) {
                    AsyncOperationResult<Fdt.Dtm.Functions.FunctionResult> res =
                        new AsyncOperationResult<Fdt.Dtm.Functions.FunctionResult>(ex);
                    this.staticFunctionEvents.OnStaticFunctionFinished(this, this.staticFunctionTag, functionId, res);
                } finally {
                    this.executeAsyncResult = null;
                }
            }
        }


        #endregion Methods
    }

    /// <summary>
    /// Holds the proxy's subscribers; each On method copies the delegate to a local before the null
    /// check, so an unsubscribe between the check and the call cannot cause a null invocation.
    /// </summary>
    internal class StaticFunctionEventsFdt2 : IStaticFunctionEventsFdt2 {
        public StaticFunctionEventsFdt2() {
        }

        #region IStaticFunctionEvents2 Members

        public event DisposedEventHandler Disposed;

        public event StaticFunctionProgressEventHandlerFdt2 StaticFunctionProgress;

        public event StaticFunctionFinishedEventHandlerFdt2 StaticFunctionFinished;

        #endregion IStaticFunctionEvents2 Members

        #region Methods

        /// <summary>
        /// The sender passed to handlers is the proxy, so the manager can read its tag.
        /// </summary>
        public void OnDisposed(object providerProxy) {
            var handler = this.Disposed;
            if (handler != null) {
                handler(providerProxy);
            }
        }

        public void OnStaticFunctionProgress(object providerProxy, Guid staticFunctionTag, ProgressInfo status) {
            var handler = this.StaticFunctionProgress;
            if (handler != null) {
                handler(providerProxy, staticFunctionTag, status);
            }
        }

        public void OnStaticFunctionFinished(object providerProxy, Guid staticFunctionTag, int functionId, AsyncOperationResult<FunctionResult> result) {
            var handler = this.StaticFunctionFinished;
            if (handler != null) {
                handler(providerProxy, staticFunctionTag, functionId, result);
            }
        }

        #endregion Methods
    }



    internal class StaticFunctionManagerFdt2 : BaseAspectsFdt2, IDisposable, IStaticFunctionManagerFdt2 {

        #region Constructors

        /// <summary>
        /// Uses the container returned by CreateCopy instead of the one passed in, and registers
        /// itself there as IBaseAspects, so objects resolved through this manager see the manager
        /// as their aspects.
        /// </summary>
        public StaticFunctionManagerFdt2(IBaseAspects baseAspects)
            : base(baseAspects) {
            IocContainer = IocContainer.CreateCopy();
            this.IocContainer.RegisterInstance<IBaseAspects>(this, false);
            InternalFactoryFdt2.InitializeClrExtension(this);

            providerProxies = new Dictionary<Guid, IStaticFunctionProxyFdt2>();
            locker = new object();
        }

        #endregion Constructors

        #region Fields


        /// <summary>
        /// Open proxies keyed by their StaticFunctionTag; entries are added in OpenStaticFunction
        /// and removed by the Disposed handler.
        /// </summary>
        private readonly Dictionary<Guid, IStaticFunctionProxyFdt2> providerProxies;

        private readonly object locker;

        #endregion Fields

        #region Methods
        /// <summary>
        /// Proxies are copied to a list under the lock and disposed outside it, because each
        /// proxy's Disposed handler removes its entry from the dictionary, and changing it while
        /// iterating would fail. The container is disposed last, after all proxies.
        /// </summary>
        public void Dispose() {
            List<IStaticFunctionProxyFdt2> proxies;
            lock (locker) {
                proxies = new List<IStaticFunctionProxyFdt2>(providerProxies.Values);
            }
            foreach (IStaticFunctionProxyFdt2 provProxy in proxies) {
                ((IDisposable)provProxy).Dispose();
            }
            ((IDisposable)IocContainer).Dispose();
        }

        /// <summary>
        /// The manager passes itself as the proxy's base aspects, so the proxy resolves services
        /// from the manager's container.
        /// </summary>
        public IStaticFunctionProxyFdt2 OpenStaticFunction(ITypeInfoProviderFdt2 container) {
            if (container == null) {
                throw new ArgumentNullException("container");
            }

            StaticFunctionInfo staticFunctionInfo = container.StaticFunctionInfo;

            IStaticFunctionProxyFdt2 providerProxy = new StaticFunctionProxyFdt2(this, container, staticFunctionInfo);

            // The handler is attached before the proxy is stored, so no stored proxy lacks the
            // cleanup that removes it on dispose.
            providerProxy.Events.Disposed += (sender) => {
                IStaticFunctionProxyFdt2 p = (IStaticFunctionProxyFdt2)sender;
                lock (locker) {
                    providerProxies.Remove(p.StaticFunctionTag);
                }
            };

            lock (locker) {
                // Dictionary.Add throws if the tag is already present, so each proxy needs a
                // distinct tag.
                providerProxies.Add(providerProxy.StaticFunctionTag, providerProxy);
            }
            return providerProxy;
        }

        #endregion Methods
    }
}
