/*
 * Runs every DTM instance in a surrogate process of its own. CreateDtm asks the resolved factory
 * for a new process, records it in the map under the DTM id, and then has that process's
 * controller create the DTM instance by name. CleanupDtm takes the process for an id out of the
 * map and shuts it down, and Dispose shuts down every process still in the map. The map is the
 * only shared state, and every access to it happens under syncRoot.
 */
using System;
using System.Collections.Generic;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Surrogate;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Constants;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    internal partial class Fdt1SurrogateManagerDtmProcessPool : BaseAspectsFdt1, IDisposable, IFdt1SurrogateManager
    {
        readonly object syncRoot;
        private Dictionary<Guid, IFdt1SurrogateProcess> surrogateProcesses;

        public Fdt1SurrogateManagerDtmProcessPool(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            this.surrogateProcesses = new Dictionary<Guid, IFdt1SurrogateProcess>();
            this.syncRoot = new object();
        }

        public void Dispose()
        {
            lock (this.syncRoot)
            {
                foreach (var surrogateProcess in this.surrogateProcesses.Values)
                {
                    surrogateProcess.Shutdown(false);
                }

                this.surrogateProcesses.Clear();
            }
        }

        /// <summary>
        /// Create Dtm to work with the manager.
        /// </summary>
        /// <param name="dtmName">The dtm name.</param>
        /// <param name="dtmId">The dtm id.</param>
        /// <param name="surrogateProcess">The AppdomainSurrogate object.</param>
        public IDtm CreateDtm(string dtmName, Guid dtmId, out IFdt1SurrogateProcess surrogateProcess)
        {
            string message = DtmContainerResources.DTMStateMachine042 + DtmContainerResources.BlankString + dtmName;
            LogEvent(LogEventTypeEnum.Event, message);

            surrogateProcess = IocContainer.Resolve<IFdt1SurrogateProcessFactory>(true).CreateFdt1Surrogate();

            lock (this.syncRoot)
            {
                // Dictionary.Add throws ArgumentException for a dtmId that is already present, so
                // an id must go through CleanupDtm before a DTM is created with it again.
                this.surrogateProcesses.Add(dtmId, surrogateProcess);
            }

            return (IDtm)surrogateProcess.SurrogateController.CreateDtmInstance(dtmName);
        }

        /// <summary>
        /// Clean up all managing
        /// </summary>
        public void CleanupDtm(Guid dtmId)
        {
            IFdt1SurrogateProcess surrogateProcess;
            lock (this.syncRoot)
            {
                // An unknown dtmId leaves surrogateProcess null, so the call does nothing for it.
                if (this.surrogateProcesses.TryGetValue(dtmId, out surrogateProcess))
                {
                    this.surrogateProcesses.Remove(dtmId);
                }
            }

            if (surrogateProcess != null)
            {
                // The shutdown runs after the lock is released, so a slow shutdown does not hold
                // up CreateDtm or CleanupDtm calls for other DTMs.
                surrogateProcess.Shutdown(false);
            }
        }        
    }
}
