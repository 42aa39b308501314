/*
 * Shares one surrogate process among all DTM instances that are created with the same name.
 * surrogateProcesses maps each name to its process, and dtmPaths maps each instance id to the name
 * it was created with. CreateDtm reuses the process for a name if one exists and otherwise creates
 * and registers a new one. CleanupDtm drops the id and shuts the process down only when no
 * remaining id still uses that name. Dispose shuts down all processes and clears both maps. Both
 * maps are read and changed only under syncRoot.
 */
using System;
using System.Linq;
using System.Collections.Generic;

using MelmeNix.DtmRuntime.Fdt1.Resources;

using Ralronex.Fdt100;

using MelmeNix.DtmRuntime.Surrogate;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Constants;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    internal partial class Fdt1SurrogateManagerProcessPerDtmType : BaseAspectsFdt1, IDisposable, IFdt1SurrogateManager
    {
        private Dictionary<string, IFdt1SurrogateProcess> surrogateProcesses;
        readonly Dictionary<Guid, string> dtmPaths; //DTMID / Path  (every dtm instance has an own id / one dll has more then one instance)
        readonly object syncRoot;

        public Fdt1SurrogateManagerProcessPerDtmType(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            this.surrogateProcesses = new Dictionary<string, IFdt1SurrogateProcess>();
            this.dtmPaths = new Dictionary<Guid, string>();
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
                this.dtmPaths.Clear();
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

            lock (this.syncRoot)
            {
                // This is the fast path for a name that already has a process. Here the id is
                // recorded and the instance is created while the lock is still held.
                if (this.surrogateProcesses.TryGetValue(dtmName, out surrogateProcess))
                {
                    // Add throws on a dtmId that is already registered, and then no instance is
                    // created.
                    this.dtmPaths.Add(dtmId, dtmName);
                    return (IDtm)surrogateProcess.SurrogateController.CreateDtmInstance(dtmName);
                }
            }

            //Create Process
            var downloadedFile = dtmName;
            // The process is created outside the lock, so two first calls for the same name can
            // both get here; the later one then uses the registered process and shuts down its own.
            surrogateProcess = IocContainer.Resolve<IFdt1SurrogateProcessFactory>(true).CreateFdt1Surrogate();
            IFdt1SurrogateProcess unusedProcess = null;
            lock (this.syncRoot)
            {
                IFdt1SurrogateProcess existingProcess;
                if (this.surrogateProcesses.TryGetValue(downloadedFile, out existingProcess))
                {
                    unusedProcess = surrogateProcess;
                    surrogateProcess = existingProcess;
                }
                else
                {
                    // The process created above becomes the one shared process for this name.
                    this.surrogateProcesses.Add(downloadedFile, surrogateProcess);
                }
                // The id is recorded in both branches, so CleanupDtm counts this instance when it
                // decides whether the process is still in use.
                this.dtmPaths.Add(dtmId, downloadedFile);
            }

            if (unusedProcess != null)
            {
                // The surplus process never served an instance, so it is shut down once the lock
                // is released.
                unusedProcess.Shutdown(false);
            }

            return (IDtm)surrogateProcess.SurrogateController.CreateDtmInstance(dtmName);
        }

        /// <summary>
        /// Clean up all managing
        /// </summary>
        public void CleanupDtm(Guid dtmId)
        {
            IFdt1SurrogateProcess surrogateProcess = null;
            lock (this.syncRoot)
            {
                string path;
                if (this.dtmPaths.TryGetValue(dtmId, out path))
                {
                    this.dtmPaths.Remove(dtmId);
                    // For example, ids A and B both map to the same name. Cleaning up A leaves B
                    // still pointing at that name, so the process stays. Cleaning up B removes the
                    // last user, and the process is taken out of the map.
                    if (this.dtmPaths.Values.All(p => p != path))
                    {
                        if (this.surrogateProcesses.TryGetValue(path, out surrogateProcess))
                        {
                            this.surrogateProcesses.Remove(path);
                        }
                    }
                }
            }


            if (surrogateProcess != null)
            {
                // The shutdown happens outside the lock, so other creates and cleanups are not
                // blocked by it.
                surrogateProcess.Shutdown(false);
            }
        }
    }
}
