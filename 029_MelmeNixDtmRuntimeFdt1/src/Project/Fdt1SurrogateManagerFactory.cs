using MelmeNix.DtmRuntime.Fdt1.Project.Internal;
using MelmeNix.DtmRuntime.Surrogate;
using MelmeNix.Runtime;
using System;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// This class contains the factory of the FDT surrogate managers.
    /// </summary>
    internal static class Fdt1SurrogateManagerFactory
    {
        /// <summary>
        /// Creates the surrogate manager specified by the configuration in the xml file.
        /// </summary>
        /// <param name="aspects">The IBaseAspects of the session.</param>
        /// <param name="threadingModel">The threading model used by the container.</param>
        /// <returns>The created IFdt1SurrogateManager.</returns>
        internal static IFdt1SurrogateManager CreateSurrogateManager(IBaseAspects aspects, DTMThreadingModelEnum threadingModel)
        {
            // Each threading model maps to exactly one surrogate manager; an unlisted value throws
            // NotSupportedException with the value in the message.
            switch (threadingModel)
            {
                case DTMThreadingModelEnum.sharedThread:                                 // Single threaded    (used by container)
                    return new Fdt1SurrogateManagerSharedThread(aspects);

                case DTMThreadingModelEnum.sharedProcess:                               // Shared process     (used by container)
                    return new Fdt1SurrogateManagerSharedProcess(aspects);

                case DTMThreadingModelEnum.dtmProcessPool:                              // Process pool       (used by container)
                    return new Fdt1SurrogateManagerDtmProcessPool(aspects);

                case DTMThreadingModelEnum.processPerDtmType:                            // Isolated process   (used by container)
                    return new Fdt1SurrogateManagerProcessPerDtmType(aspects);

                default:
                    throw new NotSupportedException(string.Format(DtmContainerResources.Fdt1SurrogateManagerFactory001, threadingModel));
            }
        }
    }
}
