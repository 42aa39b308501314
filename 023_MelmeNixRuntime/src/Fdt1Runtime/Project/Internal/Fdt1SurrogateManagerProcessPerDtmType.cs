namespace MelmeNix.Runtime.Fdt1Runtime.Project.Internal
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Ralronex.Fdt100;
    using MelmeNix.Runtime.Resources;

    /// <summary>
    /// Implements a surrogate process management according to the process-per-DTM-type model.
    /// </summary>
    internal class Fdt1SurrogateManagerProcessPerDtmType : BaseAspects, IFdt1SurrogateManager, IDisposable
    {
        /// <summary>
        /// Mapping: progId -> surrogate process wrapper
        /// </summary>
        private readonly Dictionary<string, Fdt1SurrogateProcessWrapper> _processes;

        /// <summary>
        /// Mapping: systemTag -> progId
        /// </summary>
        private readonly Dictionary<Guid, string> _dtmInstances;

        /// <summary>
        /// object used to synchronize access to _processes
        /// </summary>
        private readonly object _processesLock;

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1SurrogateManagerProcessPerDtmType"/> class.
        /// </summary>
        public Fdt1SurrogateManagerProcessPerDtmType(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // One process per progId; _dtmInstances counts how many instances still use each
            // process.
            this._processes = new Dictionary<string, Fdt1SurrogateProcessWrapper>();
            this._dtmInstances = new Dictionary<Guid, string>();
            this._processesLock = new object();
        }

        /// <summary>
        /// Disposes this instance.
        /// </summary>
        public void Dispose()
        {
            // Processes are shut down while the lock is held, so no create or cleanup runs during
            // disposal.
            lock (this._processesLock)
            {
                foreach (var processWrapper in this._processes.Values)
                {
                    processWrapper.Shutdown(false);
                }

                this._processes.Clear();
                this._dtmInstances.Clear();
            }
        }

        /// <summary>
        /// Creates a new DTM instance.
        /// </summary>
        /// <param name="progId">The ProgId of the DTM to create.</param>
        /// <param name="systemTag">System-wide unique DTM instance id.</param>
        /// <param name="processWrapper">
        /// Reference to caller provided process wrapper.<br/>
        /// Method sets this reference with an appropriate surrogate process wrapper.
        /// </param>
        /// <returns>Proxy of the DTM instance created by the surrogate process.</returns>
        public IDtm CreateDtm(string progId, Guid systemTag, out Fdt1SurrogateProcessWrapper processWrapper)
        {
            var ct = Resources.DTMContainerResources.DTMStateMachine042 + Resources.DTMContainerResources.BlankString + progId;
            this.LogEvent(LogEventTypeEnum.fdtInfo, ct);

            // check if already in pool - reuse process
            lock (this._processesLock)
            {
                // An existing process for this progId is reused for every further instance of the
                // same DTM type.
                if (this._processes.TryGetValue(progId, out processWrapper))
                {
                    // reusing existing process
                    this._dtmInstances.Add(systemTag, progId);
                    return (IDtm)processWrapper.SurrogateController.CreateDtmInstance(progId);
                }
            }

            // create new process and surrogate
            var factory = IocContainer.Resolve<IFdt1SurrogateFactory>();
            // The process is started outside the lock so a slow startup does not block other
            // callers.
            processWrapper = factory.CreateFdt1Surrogate();

            // add surrogate in process pool
            Fdt1SurrogateProcessWrapper surplusProcess = null;
            lock (this._processesLock)
            {
                // Process and first instance are recorded together under one lock.
                Fdt1SurrogateProcessWrapper existingWrapper;
                if (this._processes.TryGetValue(progId, out existingWrapper))
                {
                    // another caller pooled a process for this progId meanwhile - reuse it
                    surplusProcess = processWrapper;
                    processWrapper = existingWrapper;
                }
                else
                {
                    this._processes.Add(progId, processWrapper);
                }

                this._dtmInstances.Add(systemTag, progId);
            }

            if (surplusProcess != null)
            {
                surplusProcess.Shutdown(false);
            }

            // create the DTM instance inside the surrogate process
            return (IDtm)processWrapper.SurrogateController.CreateDtmInstance(progId);
        }

        /// <summary>
        /// Removes a DTM instance from the surrogate process.
        /// </summary>
        /// <param name="systemTag">Unique id of the DTM instance to cleanup.</param>
        public void CleanupDtm(Guid systemTag)
        {
            // Stays null when the tag is unknown or other instances still use the process, so
            // nothing is shut down.
            Fdt1SurrogateProcessWrapper surrogateProcessToShutdown = null;

            lock (this._processesLock)
            {
                string progId;
                if (this._dtmInstances.TryGetValue(systemTag, out progId))
                {
                    // The process is shut down only when no remaining tag maps to this progId.
                    this._dtmInstances.Remove(systemTag);

                    // check if last instance -> kill surrogate process
                    if (this._dtmInstances.Values.All(s => s != progId))
                    {
                        if (this._processes.TryGetValue(progId, out surrogateProcessToShutdown))
                        {
                            this._processes.Remove(progId);
                        }
                    }
                }
            }

            // shut down the process after its last DTM instance is gone
            if (surrogateProcessToShutdown != null)
            {
                // Shutdown runs outside the lock so a slow process exit does not block other
                // callers.
                surrogateProcessToShutdown.Shutdown(false);
            }
        }
    }
}
