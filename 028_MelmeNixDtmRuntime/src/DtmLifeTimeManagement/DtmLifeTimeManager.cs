/*
 * Tracks DTM containers by SystemTag in three dictionaries (starting, running and releasing), all
 * guarded by one lock. StartDtm returns a holder for a running container. For one that is starting
 * or releasing, it waits and then calls itself again. Otherwise it creates, registers and starts a
 * new container. Containers report back through the IDtmLifeTimeCallback methods, which move them
 * between the dictionaries. Events from registered containers are relayed through one connector
 * into DtmEvents.
 */
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;

namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement
{
    internal class DtmLifeTimeManager : BaseAspects, IDtmLifeTimeManager, IDtmLifeTimeCallback
    {
        private readonly IDtmContainerFactory _containerFactory;
        /// <summary>
        /// StartDtm creates a container only when its tag is in none of the three dictionaries. The
        /// callbacks then move it from one dictionary to another under _sync.
        /// </summary>
        private readonly Dictionary<Guid, IDtmContainer> _runningDtms = new Dictionary<Guid, IDtmContainer>();
        private readonly Dictionary<Guid, IDtmContainer> _startingDtms = new Dictionary<Guid, IDtmContainer>();
        private readonly Dictionary<Guid, IDtmContainer> _releasingDtms = new Dictionary<Guid, IDtmContainer>();
        /// <summary>
        /// Every read or change of the three dictionaries in this class happens inside a lock on
        /// this object.
        /// </summary>
        private readonly object _sync = new object();
        private readonly DtmProxyEventsConnector _dtmEventsConnector;

        public DtmLifeTimeManager(IBaseAspects baseAspects, IDtmContainerFactory dtmContainerFactory) : base(baseAspects)
        {
            _containerFactory = dtmContainerFactory;

            SetDtmEvents(new DTMProxyEvents());
            // The connector is built over DtmEvents, so events from containers passed to Register
            // surface through this manager's DtmEvents.
            _dtmEventsConnector = new DtmProxyEventsConnector(DtmEvents);
        }

        public bool HasRunningDtm
        {
            get
            {
                lock (_sync)
                {
                    // Returns true only if some container in the running set reports IsRunning;
                    // membership alone is not enough, and an empty set gives false.
                    return _runningDtms.Values.Any(dtm => dtm.IsRunning);
                }
            }
        }

        public int StartingDtmCount
        {
            get
            {
                lock (_sync)
                {
                    return _startingDtms.Count;
                }
            }
        }

        public int RunningDtmCount
        {
            get
            {
                lock (_sync)
                {
                    return _runningDtms.Count;
                }
            }
        }

        public int ReleasingDtmCount
        {
            get
            {
                lock (_sync)
                {
                    return _releasingDtms.Count;
                }
            }
        }

        public IDtmProxyEvents DtmEvents { get; private set; }

        private void SetDtmEvents(IDtmProxyEvents dtmEvents)
        {
            DtmEvents = dtmEvents;
        }

        public DtmContainerHolder StartDtm(StartDtmContainerArgs args)
        {
            // This holder is set only for a newly created container. It is disposed in finally
            // whether the start returns or throws, and the caller gets the separate holder that
            // StartNewDtm returns.
            DtmContainerHolder dtmHolder = null;
            try
            {
                IDtmContainer dtmContainer;
                bool isStartingState;
                bool isReleasingState = false;
                bool isNewDtm = false;
                // The state is decided under the lock, but starting and waiting happen outside it.
                // This lets callbacks such as OnContainerStarted, which also lock _sync, run
                // meanwhile.
                lock (_sync)
                {
                    Guid systemTag = args.DtmData.SystemTag;

                    if (_runningDtms.TryGetValue(systemTag, out dtmContainer))
                    {
                        // Returning here still runs finally, where dtmHolder is still null.
                        return GetDtmContainerHolder(dtmContainer);
                    }

                    isStartingState = _startingDtms.TryGetValue(systemTag, out dtmContainer);

                    if (!isStartingState)
                    {
                        // The releasing set is checked only when the tag is not starting, so at
                        // most one of the two flags is true.
                        isReleasingState = _releasingDtms.TryGetValue(systemTag, out dtmContainer);
                    }

                    if (!isStartingState && !isReleasingState)
                    {
                        // The factory is handed this manager, which is the callback the container
                        // later reports its start and release through.
                        dtmContainer = _containerFactory.CreateDtmContainer(args, this);
                        dtmHolder = GetDtmContainerHolder(dtmContainer);

                        // The events are hooked and the container is put in the starting set in
                        // the same lock. A concurrent StartDtm for the same tag then waits on this
                        // container instead of creating a second one.
                        _dtmEventsConnector.Register(dtmContainer.Events);

                        _startingDtms.Add(dtmContainer.SystemTag, dtmContainer);

                        isNewDtm = true;
                    }
                }

                if (isNewDtm)
                {
                    return StartNewDtm(dtmContainer);
                }

                if (isStartingState)
                {
                    return GetDtmFromStartingCollection(dtmContainer, args);
                }

                return GetDtmFromReleasingCollection(dtmContainer, args);
            }
            finally
            {
                dtmHolder?.Dispose();
            }
        }

        private DtmContainerHolder StartNewDtm(IDtmContainer dtmContainer)
        {
            LogDebug($"StartDtm by An IDtmProxy object", dtmContainer);

            bool started  = false;

            try
            {
                dtmContainer.StartDtm();

                // This waits with false, so the container is treated as started only once it
                // reports the full start, not the parent-for-child case.
                started  = dtmContainer.WaitForStarted(false); 

                if (!started )
                {
                    throw new DTMStartException(this, dtmContainer.DtmId, $"Failed to start DTM");
                }

                return GetDtmContainerHolder(dtmContainer);
            }
            catch (DTMNotInstalledException)
            {
                throw;
            }
            catch (Exception ex)
            {
                throw new DTMStartException(this, dtmContainer.DtmId, $"Failed to start DTM", ex);
            }
            finally
            {
                // This runs only on failure. It takes the tag out of the starting set, so a later
                // StartDtm creates a new container. If the tag has already left that set,
                // OnContainerStarted ignores the call.
                if (!started)
                {
                    OnContainerStarted(dtmContainer, false);
                }
            }
        }

        private DtmContainerHolder GetDtmFromStartingCollection(IDtmContainer dtmContainer, StartDtmContainerArgs args)
        {
            LogDebug($"StartDtm by An IDtmProxy object", dtmContainer);

            // The wait passes IsGettingParentForChild on, so a parent being fetched for a child
            // may count as started earlier.
            bool isStarted = dtmContainer.WaitForStarted(args.IsGettingParentForChild);

            // In any other case StartDtm runs again and sees the new state. For example, if the
            // start succeeded it finds the tag running and returns it; if the start failed it
            // finds no tag and creates a fresh container.
            if (args.IsGettingParentForChild && isStarted)
            {
                return GetDtmContainerHolder(dtmContainer);
            }
         
            return StartDtm(args);
        }

        private DtmContainerHolder GetDtmFromReleasingCollection(IDtmContainer dtmContainer, StartDtmContainerArgs args)
        {
            LogDebug($"StartDtm by An IDtmProxy object", dtmContainer);

            //Wait till the container is released..
            dtmContainer.WaitForReleased();

            // After the release finishes, the tag is either gone, so a new container is created,
            // or back in the running set because the release did not happen, so the existing
            // container is returned.
            return StartDtm(args);
        }

        public DtmContainerHolder TryGetDtm(Guid systemTag)
        {
            lock (_sync)
            {
                // Only the running set is searched. A tag that is still starting or releasing
                // gives null, not a wait.
                _runningDtms.TryGetValue(systemTag, out IDtmContainer dtm);

                return dtm != null ? GetDtmContainerHolder(dtm) : null;
            }
        }

        public bool IsDtmActive(Guid systemTag)
        {
            lock (_sync)
            {
                _runningDtms.TryGetValue(systemTag, out IDtmContainer dtm);

                // A tag that is not running gives false.
                return dtm != null ? dtm.IsActive : false;
            }
        }

        public ReadOnlyCollection<IDtmContainer> CloneDtmContainerList()
        {
            lock (_sync)
            {
                // This copies the running containers under the lock, so later adds and removes do
                // not change the returned list.
                return new List<IDtmContainer>(_runningDtms.Values).AsReadOnly();
            }
        }

        public void OnContainerStarted(IDtmContainer dtmContainer, bool successfull)
        {
            lock (_sync)
            {
                Guid systemTag = dtmContainer.SystemTag;

                // An unknown or already handled tag is ignored. This makes a second report for the
                // same container harmless.
                if (!_startingDtms.ContainsKey(systemTag))
                {
                    return;
                }
                _startingDtms.Remove(systemTag);

                // On failure the container leaves the starting set without being added anywhere
                // else, so nothing tracks it any more.
                if (successfull)
                {
                    _runningDtms.Add(systemTag, dtmContainer);
                }
            }
        }

        public bool OnContainerReleasing(IDtmContainer dtmContainer)
        {
            lock (_sync)
            {
                //Try to secure the dtmContainer from a new proxy..

                //The container has been removed from the collection, it might be wait to be released, return it and let it release.
                if (!_runningDtms.TryGetValue(dtmContainer.SystemTag, out IDtmContainer dtm) || dtmContainer != dtm)
                {
                    // The call is refused when the tag is not running, or when the running entry
                    // is a different container instance with the same tag. The false result tells
                    // the caller not to release.
                    LogDebug($"OnContainerReleasing: IgnoreIt", dtmContainer);
                    return false;
                }

                LogDebug($"OnContainerReleasing: Accepted", dtmContainer);

                // When accepted, the container's events stop reaching DtmEvents. It moves to the
                // releasing set, where StartDtm will wait on it.
                _dtmEventsConnector.Unregister(dtmContainer.Events);
                _runningDtms.Remove(dtmContainer.SystemTag);
                _releasingDtms.Add(dtmContainer.SystemTag, dtmContainer);

                return true;
            }
        }

        public void OnContainerReleased(IDtmContainer dtmContainer, bool dtmReleased)
        {
            lock (_sync)
            {
                // When the release succeeded, the tag leaves all three sets, and the next StartDtm
                // for it creates a new container.
                if (dtmReleased)
                {
                    LogDebug($"OnContainerReleased, DTM was Released", dtmContainer);
                    _releasingDtms.Remove(dtmContainer.SystemTag);
                }
                else //resave to the collection
                {
                    LogDebug($"OnContainerReleased, DTM wasn't Released", dtmContainer);
                    _releasingDtms.Remove(dtmContainer.SystemTag);
                    // A release that did not happen puts the container back in the running set.
                    // Its events are registered again.
                    _runningDtms.Add(dtmContainer.SystemTag, dtmContainer);
                    _dtmEventsConnector.Register(dtmContainer.Events);
                }
            }
        }

        private DtmContainerHolder GetDtmContainerHolder(IDtmContainer container)
        {
            lock (_sync)
            {
                // Every call builds a new holder bound to this manager.
                return new DtmContainerHolder(container, this, "From GetDtmContainerHolder");
            }
        }

        private void LogDebug(string message, object sender)
        {
            // Log lines name the object only by its hash code.
            MemoryLogger.Instance.Log($"DtmLifeTimeManagement: Object: {sender.GetHashCode()} - {message}");
        }
    }
}
