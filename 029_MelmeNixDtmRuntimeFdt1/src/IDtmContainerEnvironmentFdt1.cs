using MelmeNix.DtmRuntime.Fdt1.Project;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// The FDT 1.2 container manager as its DTM containers use it: the surrogate manager that creates the COM DTMs
    /// and the notifications of a container's release.
    /// </summary>
    internal interface IDtmContainerEnvironmentFdt1
    {
        IFdt1SurrogateManager SurrogateManager { get; }

        IChildDtmEventDispatcher ChildDtmEventDispatcher { get; }

        void FinalDisposeContainers();

        void OnDtmContainerDisposing(DtmContainerFdt1 container);

        void OnDtmContainerDisposingFailed(DtmContainerFdt1 container);
    }
}
