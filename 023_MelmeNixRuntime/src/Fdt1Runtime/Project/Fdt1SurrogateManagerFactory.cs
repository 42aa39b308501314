using System;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Defines a factory class to create an IFdt1SurrogateManager with a given threading model.
    /// </summary>
    internal static class Fdt1SurrogateManagerFactory
    {
        /// <summary>
        /// Creates a ISurrogateManager instance with given process model.
        /// </summary>
        /// <param name="threadingModel">The threading model to use.</param>
        /// <returns>Instance of IFdt1SurrogateManagerModel.</returns>
        internal static IFdt1SurrogateManager CreateSurrogateManager(BaseAspects baseAspects, DTMThreadingModelEnum threadingModel)
        {
            // Every supported model maps to exactly one manager type; a new enum value must be
            // added here or it throws NotSupportedException.
            switch (threadingModel)
            {
                case DTMThreadingModelEnum.sharedThread:
                {
                    return new Internal.Fdt1SurrogateManagerSharedThread(baseAspects);
                }
                case DTMThreadingModelEnum.sharedProcess:
                {
                    return new Internal.Fdt1SurrogateManagerSharedProcess(baseAspects);
                }
                case DTMThreadingModelEnum.dtmProcessPool:
                {
                    return new Internal.Fdt1SurrogateManagerDtmProcessPool(baseAspects);
                }
                case DTMThreadingModelEnum.processPerDtmType:
                {
                    return new Internal.Fdt1SurrogateManagerProcessPerDtmType(baseAspects);
                }
                default:
                    // The message is built with the current culture, unlike the invariant
                    // formatting used elsewhere.
                    throw new NotSupportedException(string.Format("Not supported threading model {0}", threadingModel));
            }
        }
    }
}
