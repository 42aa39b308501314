namespace MelmeNix.Runtime.Fdt1Runtime.Project.Internal
{
    using System;
    using System.Collections.Generic;
    using Ralronex.Fdt100;
    using MelmeNix.Runtime.Resources;

    /// <summary>
    /// Implements a surrogate process management according to the unbounded-DTM-process-pool model.
    /// </summary>
    internal class Fdt1SurrogateManagerDtmProcessPool : BaseAspects, IFdt1SurrogateManager, IDisposable
    {
        /// <summary>
        /// Mapping: SessionTag (System-wide unique DTM instance id) -> surrogate process wrapper
        /// </summary>
        private readonly Dictionary<Guid, Fdt1SurrogateProcessWrapper> _processes;

        /// <summary>
        /// object used to lock access to _processes
        /// </summary>
        private readonly object _processesLock;

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1SurrogateManagerDtmProcessPool"/> class.
        /// </summary>
        public Fdt1SurrogateManagerDtmProcessPool(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // Keyed by systemTag: each DTM instance owns exactly one process.
            this._processes = new Dictionary<Guid, Fdt1SurrogateProcessWrapper>();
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
            // every DTM gets a new process
            var ct = Resources.DTMContainerResources.DTMStateMachine042 + DTMContainerResources.BlankString + progId;
            this.LogEvent(LogEventTypeEnum.fdtInfo, ct);

            // create new process and surrogate
            var factory = IocContainer.Resolve<IFdt1SurrogateFactory>();
            // A new process is started for every instance, even for the same progId.
            processWrapper = factory.CreateFdt1Surrogate();

            // add surrogate in process pool
            lock (this._processesLock)
            {
                // Dictionary.Add throws for a duplicate systemTag; the process was already started
                // at that point.
                this._processes.Add(systemTag, processWrapper);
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
            // TryGetValue sets this to null for an unknown tag, so cleanup of an unknown tag does
            // nothing.
            Fdt1SurrogateProcessWrapper surrogateProcessToShutdown;

            lock (this._processesLock)
            {
                if (this._processes.TryGetValue(systemTag, out surrogateProcessToShutdown))
                {
                    this._processes.Remove(systemTag);
                }
            }

            // shut down the surrogate process of the DTM instance
            if (surrogateProcessToShutdown != null)
            {
                // Shutdown runs outside the lock so a slow process exit does not block other
                // callers.
                surrogateProcessToShutdown.Shutdown(false);
            }
        }
    }
}
