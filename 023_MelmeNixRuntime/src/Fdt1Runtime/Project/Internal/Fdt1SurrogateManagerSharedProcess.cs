/*
 * Hosts every FDT1 DTM it creates in one surrogate process held by the manager. The process is
 * created lazily by CreateSharedProcess, either at construction when the pre-start setting allows
 * it or on the first CreateDtm. Dispose shuts it down and clears the field, so a later CreateDtm
 * would start a new one.
 */
using System;
using Ralronex.Fdt100;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project.Internal
{
    internal class Fdt1SurrogateManagerSharedProcess : BaseAspects, IFdt1SurrogateManager
    {
        private Fdt1SurrogateProcessWrapper _dtmProcess;

        public Fdt1SurrogateManagerSharedProcess(BaseAspects baseAspects) : base(baseAspects)
        {
            // Initialize FDT1 surrogate process.
            InitializeFdt1DtmSurrogateProcess();
        }

        public void Dispose()
        {
            if (_dtmProcess != null)
            {
                _dtmProcess.Shutdown(false);
                _dtmProcess = null;
            }
        }

        public IDtm CreateDtm(string progId, Guid systemTag, out Fdt1SurrogateProcessWrapper processWrapper)
        {
            string msg = DTMContainerResources.DTMStateMachine070 + DTMContainerResources.BlankString + progId;
            LogEvent(LogEventTypeEnum.fdtInfo, msg);

            // Ensures the process exists; each DTM goes into this same process and the out
            // parameter returns the shared wrapper.
            CreateSharedProcess();

            // We have been create the communication channel to the DTM, now create the DTM.
            processWrapper = _dtmProcess;
            return (IDtm)_dtmProcess.SurrogateController.CreateDtmInstance(progId);
        }

        /// <summary>
        /// Does nothing; the shared process is only shut down by Dispose.
        /// </summary>
        public void CleanupDtm(Guid systemTag)
        {
        }

        private void InitializeFdt1DtmSurrogateProcess()
        {
            if (PreStartFdt1Surrogate() == false)
            {
                return;
            }

            // Load surrogate host process.
            CreateSharedProcess();
        }

        /// <summary>
        /// Check whether is needed to pre-start FDT1 surrogate process.
        /// </summary>
        private bool PreStartFdt1Surrogate()
        {
            return Settings.GetSetting("configuration/appSettings/settings/add[@key = \"PrestartFdt1SurrogateProcess\"]", true);
        }

        private void CreateSharedProcess()
        {
            // FDT1 DTM surrogate process has not been initialized now.
            if (_dtmProcess == null)
            {
                // Create FDT1 surrogate factory.
                IFdt1SurrogateFactory surrogateFactory = IocContainer.Resolve<IFdt1SurrogateFactory>();
                try
                {
                    _dtmProcess = surrogateFactory.CreateFdt1Surrogate();
                }
                catch (Fdt1SurrogatException exception)
                {
                    // Only this exception type is wrapped; _dtmProcess stays null, so the next
                    // call tries to create the process again.
                    throw new RuntimeFrameException(this, "Initialize FDT1 Surrogate process failed.", exception);
                }
            }
        }
    }
}
