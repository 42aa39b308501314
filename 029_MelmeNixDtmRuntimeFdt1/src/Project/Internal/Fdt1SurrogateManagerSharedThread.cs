using System;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt1.Resources;

using Ralronex.Fdt100;

using MelmeNix.DtmRuntime.Surrogate;
using MelmeNix.Runtime.Utilities.Fdt1;

namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    /// <summary>
    /// Creates DTMs as COM objects inside this process, so there is no helper process to track or
    /// shut down.
    /// </summary>
    internal class Fdt1SurrogateManagerSharedThread : BaseAspectsFdt1, IDisposable, IFdt1SurrogateManager
    {
        public Fdt1SurrogateManagerSharedThread(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// Create Dtm to work with the manager.
        /// </summary>
        /// <param name="dtmName">The dtm name.</param>
        /// <param name="dtmId">The dtm id.</param>
        /// <param name="surrogateProcess">The AppdomainSurrogate object.</param>
        public IDtm CreateDtm(string dtmName, Guid dtmId, out IFdt1SurrogateProcess surrogateProcess)
        {
            string message = DtmContainerResources.DTMStateMachine040 + DtmContainerResources.BlankString + dtmName;
            LogEvent(LogEventTypeEnum.Event, message);

            // Null tells the caller that no helper process is used for this DTM.
            surrogateProcess = null;
            return (IDtm)NativeUtilities.CreateComObject(dtmName);
        }

        /// <summary>
        /// Clean up all managing
        /// </summary>
        public void CleanupDtm(Guid dtmId)
        {
        }
    }
}
