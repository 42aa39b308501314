#region Using Directives

using System;
using System.Collections.Generic;
using System.Linq;

using Fdt;
using Fdt.ClrExtension;
using Fdt.Dtm.Functions;
using Fdt.Frame;

using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Fdt2Runtime.Frame;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime {
    /// <summary>
    ///   Proxy of a static function, which provides support for <see cref="IStaticFunction" />.
    /// </summary>
    /// <remarks>
    ///   The proxy instance is created by <c>StaticFunctionManager.OpenStaticFunction()</c> and destroyed by <c>Dispose()</c>.
    /// </remarks>
    internal class StaticFunctionProxy : BaseAspects, IStaticFunctionProxy, IDisposable {
        /// <summary>
        ///   Default value of trace level, <see cref="Fdt.Frame.TraceEventType.Information" />.
        /// </summary>
        private const TraceEventType DefaultTraceLevel = TraceEventType.Information;

        /// <summary>
        ///   Argument, <see cref="StaticFunctionManager.OpenStaticFunction" />.
        /// </summary>
        private readonly Fdt2TypeInfoProvider _fdt2TypeInfo;

        private readonly StaticFunctionEvents _events;

        private readonly Guid _tag;

        private readonly StaticFunctionInfo _staticFunctionInfo;

        /// <summary>
        ///   The lock of all the following members. The asynchronous operation should use this lock to update state.
        /// </summary>
        private readonly object _stateLock;

        /// <summary>
        ///   The bridge of callback from DTM static function to host.
        /// </summary>
        private ITrace _trace;

        /// <summary>
        ///   Reference to assembly provided static function.
        /// </summary>
        /// <remarks>
        ///   It has been created in <c>LoadStaticFunction()</c> and destroyed in <c>Dispose()</c>.
        /// </remarks>
        private IStaticFunction _staticFunction;

        /// <summary>
        ///   The ongoing execution of static function.
        /// </summary>
        private IAsyncResult _executeAsyncResult;

        /// <summary>
        ///   Initializes a new instance of the <see cref="StaticFunctionProxy" /> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="fdt2TypeInfo">Information of static function provider.</param>
        /// <param name="staticFunctionInfo">Information of static function.</param>
        public StaticFunctionProxy(BaseAspects baseAspects, Fdt2TypeInfoProvider fdt2TypeInfo, StaticFunctionInfo staticFunctionInfo)
            : base(baseAspects) {
            _fdt2TypeInfo = fdt2TypeInfo;
            _staticFunctionInfo = staticFunctionInfo;
            _events = new StaticFunctionEvents();
            _tag = Guid.NewGuid();
            _stateLock = new object();
        }

        /// <summary>
        ///   Gets unique tag for this static function.
        /// </summary>
        /// <value>
        ///   Unique tag for this static function
        /// </value>
        Guid IStaticFunctionProxy.StaticFunctionTag {
            get {
                return _tag;
            }
        }

        /// <summary>
        ///   Gets information of static function, as described in DTM.
        /// </summary>
        /// <value>
        ///   Information of static function.
        /// </value>
        StaticFunctionInfo IStaticFunctionProxy.StaticFunctionInfo {
            get {
                return _staticFunctionInfo;
            }
        }

        /// <summary>
        ///   Gets events which may be raised during lifetime of this static function.
        /// </summary>
        /// <value>
        ///   Events which may be raised during lifetime of this static function.
        /// </value>
        StaticFunctionEvents IStaticFunctionProxy.Events {
            get {
                return _events;
            }
        }

        /// <summary>
        ///   Invokes the specified static function.
        /// </summary>
        /// <param name="functionId">The static function ID.</param>
        /// <param name="arguments">Input parameters of the specified static function.</param>
        /// <exception cref="NotSupportedException">The device type does NOT support static function.</exception>
        /// <exception cref="ArgumentException">The specified static function does NOT exist.</exception>
        void IStaticFunctionProxy.Execute(Int32 functionId, FdtList<FunctionArgument> arguments) {
            // A device type without a static function list cannot execute anything, so this check
            // fails before any assembly is loaded.
            if (_staticFunctionInfo == null || _staticFunctionInfo.StaticFunctionItems == null)
                throw new NotSupportedException("The device type does NOT support static function.");

            StaticFunctionDescription functionItem =
                _staticFunctionInfo.StaticFunctionItems.FirstOrDefault(item => item.FunctionId == functionId);
            if (functionItem == null)
                throw new ArgumentException("The specified static function does not exist.", "functionId");

            // Arguments that carry a communication request have no usable default, so the caller
            // must supply them; this runs before PrepareArguments, which can only fill in
            // defaults.
            bool isAllCommunicationArgumentsProvided = IsAllCommunicationArgumentsProvided(
                functionItem.InputParameters,
                arguments);
            if (!isAllCommunicationArgumentsProvided)
                throw new ArgumentException(
                    "All function arguments which has communication request should be provided.",
                    "arguments");

            FdtList<FunctionArgument> inputArguments;
            try {
                inputArguments = PrepareArguments(functionItem.InputParameters, arguments);
            } catch (ArgumentException exception) {
                // The runtime does NOT need to correct the static function, only report error to host.
                throw new ArgumentException("All mandatory arguments should be provided.", "arguments", exception);
            }
            // Loading is lazy and happens after validation, so bad arguments never cause the
            // provider assembly to be loaded.
            LoadStaticFunction();

            ExecuteStaticFunction(functionItem, inputArguments);
        }

        /// <summary>
        /// Cancels the ongoing execution.
        /// </summary>
        void IStaticFunctionProxy.CancelExecute() {
            lock (_stateLock) {
                if (_executeAsyncResult == null)
                    throw new InvalidOperationException("There is NO ongoing execution to cancel.");
                // Cancellation is only requested here; the outcome arrives later through
                // HandleAsyncCallback, which reports it as a result carrying no value.
                _staticFunction.CancelExecute(_executeAsyncResult);
            }
        }

        /// <summary>
        /// Releases all resources used by this object.
        /// </summary>
        void IDisposable.Dispose() {
            lock (_stateLock) {
                // Releasing during an execution is refused, so callers must cancel the run and
                // wait for the finished event before disposing.
                if (_executeAsyncResult != null)
                    throw new InvalidOperationException("The static function is executing.");
                if (_staticFunction != null) {
                    LogEvent(LogEventTypeEnum.fdtInfo,
                             string.Format("Release StaticFunction {0}.", _tag));
                    // The release is waited on synchronously while the state lock is held, so
                    // other proxy calls block until it completes.
                    _staticFunction.EndRelease(_staticFunction.BeginRelease(null, null, null));
                    ClearStaticFunctionReference();
                    // Raising Disposed makes the manager drop this proxy from its collection, and
                    // nothing is raised when no function was ever loaded.
                    _events.OnDisposed(this);
                }
            }
        }

        /// <summary>
        ///   Inits static function provider and static function.
        /// </summary>
        private void LoadStaticFunction() {
            string dtmUri;
            TraceEventType fdt2TraceEventLevel;
            lock (_stateLock) {
                // A function that is already loaded is reused, so repeated Execute calls
                // initialise the provider only once per load.
                if (_staticFunction != null) {
                    return;
                }

                IObjectLoader loader = IocContainer.Resolve<IObjectLoader>();

                LogEvent(LogEventTypeEnum.fdtInfo,
                         "Load StaticFunction assembly.");

                // StaticFunctionProviderRef is normalized, assuming the DTM manifest files are DTMAccessRootUri+ManifestTypeInfo.TPath.
                var dtmObjectLoadingInfo = new DtmObjectLoadingInfo {
                    DtmTypeId = _fdt2TypeInfo.DtmTypeId,
                    DtmRootPath = _fdt2TypeInfo.DtmRootPath,
                    DtmObjectRef = _staticFunctionInfo.StaticFunctionProviderRef
                };

                // Load the static function provider
                _staticFunction = loader.CreateStaticFunctionProxy(dtmObjectLoadingInfo);
                // The root path is copied inside the lock and Init below runs inside it as well.
                dtmUri = dtmObjectLoadingInfo.DtmRootPath;

                // The trace callback is created once and kept across reloads, so a proxy keeps the
                // same trace bridge after a release.
                if (_trace == null) {
                    _trace = new TraceCallback(this, GuidConverter.GuidToString(_tag));
                }

                LogEvent(LogEventTypeEnum.fdtInfo,
                         string.Format("Init StaticFunction {0}.", _tag));
                fdt2TraceEventLevel = GetFdt2TraceLevel(DefaultTraceLevel);
                try {
                    _staticFunction.Init(_tag, dtmUri, _trace, fdt2TraceEventLevel);
                } catch {
                    ClearStaticFunctionReference();
                    throw;
                }
            }
        }

        private void ClearStaticFunctionReference() {
            var disposable = _staticFunction as IDisposable;
            if (disposable != null)
                disposable.Dispose();
            _staticFunction = null;
        }

        /// <summary>
        ///   Executes the static function.
        /// </summary>
        /// <param name="functionItem">The static function.</param>
        /// <param name="inputArguments">The input arguments.</param>
        /// <exception cref="InvalidOperationException">The static function is already executing.</exception>
        private void ExecuteStaticFunction(StaticFunctionDescription functionItem, FdtList<FunctionArgument> inputArguments) {
            lock (_stateLock) {
                if (_executeAsyncResult != null)
                    throw new InvalidOperationException("The static function is already executing.");

                int functionId = functionItem.FunctionId;
                // The function Id is passed as the async state, and HandleAsyncCallback reads it
                // back to report which function finished.
                IAsyncResult asyncResult = _staticFunction.BeginExecute(functionId, inputArguments,
                                                                   HandleProgressCallback, HandleAsyncCallback,
                                                                   functionId);
                if (!asyncResult.CompletedSynchronously)
                    _executeAsyncResult = asyncResult;
            }
        }

        private bool IsAllCommunicationArgumentsProvided(IEnumerable<FunctionArgumentDescription> parameters,
                                                         FdtList<FunctionArgument> inputArguments) {
            if (parameters == null)
                return true;
            var propertiesNeedToBeProvided = parameters.OfType<StaticFunctionArgumentDescription>()
                                                       .Where(s => !string.IsNullOrEmpty((s.CommunicationRequest)))
                                                       .ToList();
            if (inputArguments == null) {
                // With no arguments supplied, this succeeds only when no parameter needs a
                // communication request.
                return propertiesNeedToBeProvided.Count == 0;
            }
            // Only the presence of each Id is checked; the values themselves are not validated
            // here.
            return propertiesNeedToBeProvided.All(p => inputArguments.Exists(a => a.Id == p.Id));
        }

        private FdtList<FunctionArgument> PrepareArguments(IEnumerable<FunctionArgumentDescription> parameters,
                                                           FdtList<FunctionArgument> inputArguments) {
            FdtList<FunctionArgument> arguments = new FdtList<FunctionArgument>();

            // fill up mandatory arguments
            if (parameters != null) {
                // A null caller list is replaced by a new list, so the defaults have somewhere to
                // go. When the caller passed a list, the defaults are added to that list itself.
                if (inputArguments == null)
                    inputArguments = new FdtList<FunctionArgument>();
                var mandatoryParameters =
                    parameters.Where(p => !p.IsOptional && !inputArguments.Exists(a => a.Id == p.Id)).ToList();

                foreach (var parameter in mandatoryParameters) {
                    // A mandatory parameter that is missing and has no default cannot be filled
                    // in, so the whole call fails.
                    if (string.IsNullOrEmpty(parameter.DefaultValue)) {
                        string errorInfo = string.Format(
                            "The mandatory argument was not provided: ID {0}, Lable {1}.",
                            parameter.Id, parameter.Label);
                        throw new ArgumentException(errorInfo);
                    }
                    FunctionArgument argument = new FunctionArgument(parameter.Id, parameter.DefaultValue);
                    inputArguments.Add(argument);
                }
            }

            // get input arguments
            if (inputArguments != null) {
                // The result list starts empty, so this filter only removes duplicates already
                // copied. When the input repeats an Id, the first occurrence is kept.
                var arrangedInputArguments = inputArguments.Where(i => !arguments.Exists(c => c.Id == i.Id)).ToList();
                arguments.AddRange(arrangedInputArguments);
            }

            // An empty argument set is passed on as null rather than as an empty list.
            if (arguments.Count == 0)
                return null;
            return arguments;
        }

        /// <summary>
        ///   Callback from the static function provider when it has progress.
        /// </summary>
        /// <param name="progressInfo">The progress information.</param>
        /// <param name="asyncState">State of the async.</param>
        private void HandleProgressCallback(ProgressInfo progressInfo, object asyncState) {
            // Progress is forwarded without taking the state lock, so handlers may run at the same
            // time as other proxy calls.
            _events.OnStaticFunctionProgress(this, _tag, progressInfo);
        }

        /// <summary>
        ///   The callback when the static functino provider finihes executing.
        /// </summary>
        /// <param name="asyncResult">The async result.</param>
        private void HandleAsyncCallback(IAsyncResult asyncResult) {
            lock (_stateLock) {
                // The async state is always the boxed function Id set in ExecuteStaticFunction.
                int functionId = (int)asyncResult.AsyncState;
                try {
                    FunctionResult functionResult = _staticFunction.EndExecute(asyncResult);
                    AsyncOperationResult<FunctionResult> result =
                        new AsyncOperationResult<FunctionResult>(functionResult);
                    _events.OnStaticFunctionFinished(this, _tag, functionId, result);
                } catch (FdtOperationCancelledException) {
                    AsyncOperationResult<FunctionResult> result = new AsyncOperationResult<FunctionResult>();
                    _events.OnStaticFunctionFinished(this, _tag, functionId, result);
                } catch (FdtException exception) {
                    AsyncOperationResult<FunctionResult> result = new AsyncOperationResult<FunctionResult>(exception);
                    _events.OnStaticFunctionFinished(this, _tag, functionId, result);
                } finally {
                    // The execution slot is cleared in every case, even when a handler throws, so
                    // a new Execute or a Dispose is allowed afterwards. Exceptions other than
                    // FdtException still propagate out of this method.
                    _executeAsyncResult = null;
                }
            }
        }
    }
}
