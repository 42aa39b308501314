/*
 * Hands the same surrogate process to every DTM. The constructor creates that process at once when
 * the UseSharedSurrogateAppdomain setting is on; otherwise the first CreateDtm creates it.
 * CleanupDtm does nothing, so the process lives until Dispose shuts it down.
 */
using System;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Constants;
using MelmeNix.DtmRuntime.Fdt1.Resources;

using Ralronex.Fdt100;

using MelmeNix.DtmRuntime.Surrogate;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    internal partial class Fdt1SurrogateManagerSharedProcess : BaseAspectsFdt1, IDisposable, IFdt1SurrogateManager
    {
        private IFdt1SurrogateProcess sharedSurrogateProcess;

        public Fdt1SurrogateManagerSharedProcess(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            CreateSurrrogateIfNeed();
        }

        public void Dispose()
        {
            // Setting the field to null means that a CreateDtm after Dispose starts a new process
            // through CreateSurrogate.
            this.sharedSurrogateProcess?.Shutdown(false);

            this.sharedSurrogateProcess = null;
        }

        /// <summary>
        /// Create Dtm to work with the manager.
        /// </summary>
        /// <param name="dtmName">The Dtm name.</param>
        /// <param name="dtmId">The Dtm id.</param>
        /// <param name="surrogateProcess">The Appdomain surrogate object.</param>
        public IDtm CreateDtm(string dtmName, Guid dtmId, out IFdt1SurrogateProcess surrogateProcess)
        {
            var logMessage = DtmContainerResources.DTMStateMachine070 + DtmContainerResources.BlankString + dtmName;
            LogEvent(LogEventTypeEnum.Event, logMessage);

            CreateSurrogate();

            // Every caller gets the same process instance through the out parameter.
            surrogateProcess = this.sharedSurrogateProcess;

            return (IDtm)this.sharedSurrogateProcess.SurrogateController.CreateDtmInstance(dtmName);
        }



        /// <summary>
        /// Cleans up all managing
        /// </summary>
        public void CleanupDtm(Guid dtmId)
        {
        }

        private void CreateSurrrogateIfNeed()
        {
            // With the setting off, the process is not created here, and CreateDtm creates it
            // later.
            if (!IsSharedSurrogateProcess())
            {
                return;
            }

            CreateSurrogate();
        }

        private bool IsSharedSurrogateProcess()
        {
            return Settings.GetSetting(SettingTagConstants.UseSharedSurrogateAppdomain, true);
        }

        private void CreateSurrogate()
        {
            //Create Process
            if (this.sharedSurrogateProcess == null)
            {
                try
                {
                    // The field is assigned only when the factory returns, so after a failure it
                    // stays null and the next CreateDtm tries again.
                    this.sharedSurrogateProcess = IocContainer.Resolve<IFdt1SurrogateProcessFactory>(true).CreateFdt1Surrogate();
                }
                catch (Fdt1SurrogatException ex)
                {
                    // Only Fdt1SurrogatException is wrapped, with the NotCreate message; other
                    // exceptions from the factory pass through unchanged.
                    throw new RuntimeFrameException(this, DtmContainerResources.NotCreate, ex);
                }

            }
        }
    }
}
