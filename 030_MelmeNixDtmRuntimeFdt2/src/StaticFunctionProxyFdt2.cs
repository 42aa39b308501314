/*
 * Wraps a lazily created static-function proxy so that one function, picked by id from the
 * StaticFunctionInfo, runs asynchronously at a time. Execute checks the caller's arguments against
 * the function's input parameter descriptions and fills in defaults for missing non-optional ones.
 * On first use it creates and initializes the proxy, then starts BeginExecute. Progress and finish
 * callbacks come back as events on a StaticFunctionEventsFdt2 instance. _syncRoot guards _proxy
 * and _asyncResult. _asyncResult is set by a started execution and cleared in the finish callback;
 * while it is set, a second Execute and Dispose are refused and CancelExecute is allowed.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Fdt;
using Fdt.ClrExtension;
using Fdt.Dtm.Functions;
using Fdt.Frame;

using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    internal class StaticFunctionProxyFdt2 : BaseAspectsFdt2, IStaticFunctionProxyFdt2
    {
        /// <summary>
        /// Raises the progress, finished and disposed notifications that subscribers see through
        /// the Events property.
        /// </summary>
        private readonly StaticFunctionEventsFdt2 _events;
        /// <summary>
        /// A new Guid for each instance, passed to proxy Init, used in log and trace names, and
        /// sent with every progress and finish event so listeners can tell instances apart.
        /// </summary>
        private readonly Guid _staticFunctionTag;
        private readonly ITypeInfoProviderFdt2 _typeInfoProviderFdt2;
        private readonly StaticFunctionInfo _staticFunctionInfo;
        private readonly object _syncRoot;
        private ITrace _trace;
        /// <summary>
        /// Null until the first Execute and again after Dispose; InitProxy tests it under _syncRoot
        /// so only one proxy is created.
        /// </summary>
        private IStaticFunction _proxy;

        /// <summary>
        /// Holds the handle of the pending BeginExecute; CancelExecute needs it and ProxyOnFinished
        /// resets it to null.
        /// </summary>
        private IAsyncResult _asyncResult;

        public StaticFunctionProxyFdt2(IBaseAspects baseAspects, ITypeInfoProviderFdt2 typeInfoProviderFdt2, StaticFunctionInfo staticFunctionInfo) : base(baseAspects)
        {
            _typeInfoProviderFdt2 = typeInfoProviderFdt2;
            _staticFunctionInfo = staticFunctionInfo;
            _events = new StaticFunctionEventsFdt2();

            _staticFunctionTag = Guid.NewGuid();
            _syncRoot = new object();
        }

        #region IStaticFunctionProxyFdt2 Implementation

        Guid IStaticFunctionProxyFdt2.StaticFunctionTag => _staticFunctionTag;

        StaticFunctionInfo IStaticFunctionProxyFdt2.StaticFunctionInfo => _staticFunctionInfo;

        IStaticFunctionEventsFdt2 IStaticFunctionProxyFdt2.Events => _events;

        void IStaticFunctionProxyFdt2.Execute(int id, FdtList<FunctionArgument> functionArguments)
        {
            if (_staticFunctionInfo == null || _staticFunctionInfo.StaticFunctionItems == null)
            {
                throw new NotSupportedException("StaticFunctionInfo and StaticFunctionItems cannot be null.");
            }

            // Takes the first description with a matching FunctionId, so later duplicates of an id
            // are ignored.
            StaticFunctionDescription staticFunctionDescription = _staticFunctionInfo.StaticFunctionItems.FirstOrDefault(sfd => sfd.FunctionId == id);

            if (staticFunctionDescription == null)
            {
                throw new ArgumentException("No StaticFunctionDescription exists for this FunctionId.", nameof(id));
            }

            // Only mandatory arguments are checked here, meaning StaticFunctionArgumentDescription
            // entries with a non-empty CommunicationRequest; a missing one throws before any proxy
            // is created.
            if (!HasValidFunctionArgumentsList(staticFunctionDescription.InputParameters, functionArguments))
            {
                throw new ArgumentException("No FunctionArguments are needed for this FunctionId.", nameof(functionArguments));
            }

            FdtList<FunctionArgument> functionArgumentsToUse;
            try
            {
                // Throws ArgumentException when a non-optional argument is missing and has no
                // default value; it is rethrown below with the original as inner exception.
                functionArgumentsToUse = GetFunctionArgumentsToUse(staticFunctionDescription.InputParameters, functionArguments);
            }
            catch (ArgumentException exc)
            {
                throw new ArgumentException("FunctionArguments are invalid for this FunctionId.", nameof(functionArguments), exc);
            }

            // Must run before CallExecute, which calls BeginExecute on _proxy.
            InitProxy();

            CallExecute(staticFunctionDescription, functionArgumentsToUse);
        }

        void IStaticFunctionProxyFdt2.CancelExecute()
        {
            lock (_syncRoot)
            {
                if (_asyncResult == null)
                {
                    throw new InvalidOperationException("A previous execution must run to be able to cancel it.");
                }

                // Does not clear _asyncResult; the cancelled run still ends through
                // ProxyOnFinished, which reports an empty result and clears it.
                _proxy.CancelExecute(_asyncResult);
            }
        }

        #endregion

        #region IDisposable Implementation

        void IDisposable.Dispose()
        {
            // A pending execution makes Dispose throw; if no proxy was ever created, Dispose does
            // nothing and raises no disposed event.
            lock (_syncRoot)
            {
                if (_asyncResult != null)
                {
                    throw new InvalidOperationException("Operations are running, StaticFunctionProxyFdt2 can not be disposed");
                }

                if (_proxy != null)
                {
                    LogEvent(LogEventTypeEnum.ProxyCall, $"Dispose Fdt2 DTM:{_staticFunctionTag}called");

                    // Calling EndRelease right after BeginRelease makes the release wait
                    // synchronously before the proxy is dropped.
                    _proxy.EndRelease(_proxy.BeginRelease(null, null, null));

                    ReleaseProxy();

                    _events.OnDisposed(this);
                }
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Creates the proxy under the lock, then calls Init outside it, using a root path captured
        /// while the lock was held.
        /// </summary>
        private void InitProxy()
        {
            string dtmRootPath;

            lock (_syncRoot)
            {
                if (_proxy != null)
                {
                    return;
                }

                LogEvent(LogEventTypeEnum.ProxyCall, "DoCreateStaticFunctionProxy called");

                DtmObjectLoadingInfo dtmObjectLoadingInfo = new DtmObjectLoadingInfo
                {
                    DtmTypeId = _typeInfoProviderFdt2.DtmTypeId,
                    DtmRootPath = _typeInfoProviderFdt2.DtmRootPath,
                    DtmObjectRef = _staticFunctionInfo.StaticFunctionProviderRef
                };

                _proxy = IocContainer.Resolve<IObjectLoader>(true).CreateStaticFunctionProxy(dtmObjectLoadingInfo);

                // Captured inside the lock so the Init call below does not need to read the
                // loading info again.
                dtmRootPath = dtmObjectLoadingInfo.DtmRootPath;
            }

            if (_trace == null)
            {
                // Created once and kept, so a proxy recreated after Dispose reuses the same trace
                // callback.
                _trace = new TraceCallback(this, _staticFunctionTag.GuidToString());
            }

            LogEvent(LogEventTypeEnum.ProxyCall, $"Fdt2 DTM:{_staticFunctionTag} proxy.Init called");
            TraceEventType traceLevel = InternalFactoryFdt2.GetFdt2TraceLevel(Settings, TraceEventType.All);
            _proxy.Init(_staticFunctionTag, dtmRootPath, _trace, traceLevel);
        }

        /// <summary>
        /// Callers hold _syncRoot; setting _proxy to null lets the next Execute create and
        /// initialize a fresh proxy.
        /// </summary>
        private void ReleaseProxy()
        {
            IDisposable disposable = _proxy as IDisposable;
            disposable?.Dispose();
            _proxy = null;
        }

        private void CallExecute(StaticFunctionDescription staticFunctionDescription, FdtList<FunctionArgument> functionArguments)
        {
            lock (_syncRoot)
            {
                if (_asyncResult != null)
                {
                    throw new InvalidOperationException("StaticFunctionProxyFdt2 is currently running an execution.");
                }

                int id = staticFunctionDescription.FunctionId;
                // The function id goes in as the async state so ProxyOnFinished can report which
                // function finished.
                _asyncResult = _proxy.BeginExecute(id, functionArguments, ProxyOnProgress, ProxyOnFinished, id);
            }
        }

        /// <summary>
        /// Returns true when there are no descriptions. Null arguments pass only when nothing is
        /// mandatory; otherwise every mandatory id must appear. Example: mandatory ids 1 and 3 with
        /// supplied ids 1 and 2 gives false.
        /// </summary>
        private bool HasValidFunctionArgumentsList(IEnumerable<FunctionArgumentDescription> functionArgumentDescriptions, FdtList<FunctionArgument> functionArguments)
        {
            FdtList<FunctionArgument> functionArgumentsCopy = functionArguments;

            if (functionArgumentDescriptions == null)
            {
                return true;
            }

            List<StaticFunctionArgumentDescription> mandatoryFunctionArgumentDescriptions = functionArgumentDescriptions
                .OfType<StaticFunctionArgumentDescription>()
                .Where(sd => !string.IsNullOrEmpty(sd.CommunicationRequest))
                .ToList();

            if (functionArgumentsCopy == null)
            {
                return mandatoryFunctionArgumentDescriptions.Count == 0;
            }

            return mandatoryFunctionArgumentDescriptions.All(mandatoryArg => functionArgumentsCopy.Exists(arg => arg.Id == mandatoryArg.Id));
        }

        private FdtList<FunctionArgument> GetFunctionArgumentsToUse(IEnumerable<FunctionArgumentDescription> functionArgumentDescriptions, FdtList<FunctionArgument> functionArguments)
        {
            // When functionArguments is not null this is the caller's own list, so the defaults
            // added below also show up in it.
            FdtList<FunctionArgument> functionArgumentsCopy = functionArguments ?? new FdtList<FunctionArgument>();

            FdtList<FunctionArgument> resultFunctionArguments = new FdtList<FunctionArgument>();

            if (functionArgumentDescriptions != null)
            {
                // Despite the variable name, this selects the non-optional descriptions that the
                // caller did not supply. A null functionArguments is treated as an empty list.
                List<FunctionArgumentDescription> optionalFunctionArgumentDescriptions = functionArgumentDescriptions
                    .Where(sd => !sd.IsOptional && !functionArgumentsCopy.Exists(arg => arg.Id == sd.Id))
                    .ToList();

                foreach (FunctionArgumentDescription functionArgumentDescription in optionalFunctionArgumentDescriptions)
                {
                    // Clone a functionArgument for each of the argument description in order to not set the copy of the Default value.
                    // For non optional arguments, the functionArgument from the functionArgumentsCopy should always be provided otherwise an exception will be thrown.
                    if (string.IsNullOrEmpty(functionArgumentDescription.DefaultValue))
                    {
                        // A non-optional argument with neither a supplied value nor a default
                        // cannot be filled in, so the call is rejected.
                        throw new ArgumentException($"FunctionArgument {functionArgumentDescription.Id} with title '{functionArgumentDescription.Label}' is not optional but no functionArgument value was provided.");
                    }

                    // Builds a new FunctionArgument for each default, so supplied arguments are
                    // never altered.
                    FunctionArgument functionArgumentCopy = new FunctionArgument(functionArgumentDescription.Id, functionArgumentDescription.DefaultValue);

                    functionArgumentsCopy.Add(functionArgumentCopy);
                }
            }

            if (functionArgumentsCopy != null)
            {
                List<FunctionArgument> modifiedFunctionArguments = functionArgumentsCopy
                    .Where(arg => !resultFunctionArguments.Exists(resultArg => resultArg.Id == arg.Id))
                    .ToList();

                resultFunctionArguments.AddRange(modifiedFunctionArguments);
            }

            // Example: a non-optional description A with default "5", an optional description B,
            // and no supplied arguments gives [A="5"]. No descriptions and null arguments give
            // null.
            return resultFunctionArguments.Count == 0 ? null : resultFunctionArguments;
        }

        private void ProxyOnProgress(ProgressInfo progress, object context)
        {
            // Transform progress messages into events.
            _events.OnStaticFunctionProgress(this, _staticFunctionTag, progress);
        }

        private void ProxyOnFinished(IAsyncResult asyncResult)
        {
            // The lock means the finish events are raised while _syncRoot is held, and
            // _asyncResult is cleared before the next Execute can start.
            lock (_syncRoot)
            {
                // The id that CallExecute passed to BeginExecute as the state object.
                var staticFunctionId = (int)asyncResult.AsyncState;
                try
                {
                    FunctionResult functionResultDatatype = _proxy.EndExecute(asyncResult);

                    AsyncOperationResult<FunctionResult> result = new AsyncOperationResult<FunctionResult>(functionResultDatatype);

                    _events.OnStaticFunctionFinished(this, _staticFunctionTag, staticFunctionId, result);
                }
                catch (FdtOperationCancelledException)
                {
                    // A cancelled run is reported as a result with neither a value nor an
                    // exception.
                    AsyncOperationResult<FunctionResult> result = new AsyncOperationResult<FunctionResult>();

                    _events.OnStaticFunctionFinished(this, _staticFunctionTag, staticFunctionId, result);
                }
                catch (FdtException exception)
                {
                    AsyncOperationResult<FunctionResult> result = new AsyncOperationResult<FunctionResult>(exception);

                    _events.OnStaticFunctionFinished(this, _staticFunctionTag, staticFunctionId, result);
                }
                finally
                {
                    // Runs even when EndExecute throws an exception that is not an FdtException,
                    // so the instance can execute again.
                    _asyncResult = null;
                }
            }
        }

        #endregion
    }
}
