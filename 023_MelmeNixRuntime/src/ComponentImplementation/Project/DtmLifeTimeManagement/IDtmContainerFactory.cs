/*
 * Declares the factory that builds a DTM container from start arguments and hands it the callback
 * that receives the container's lifetime notifications.
 */
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    /// <summary>
    /// Mutable instance see <see cref="IFdt2DtmContainerEnvironment"/>
    /// </summary>
    interface IDtmContainerFactory
    {
        IDtmContainer CreateDtmContainer(StartDtmContainerArgs startArgs, IDtmLifeTimeCallback containerManager);
    }
}
