using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// What the FDT 3 DTM containers of a project share: the caller's environment, the project and the queues of the
    /// callbacks and child events.
    /// </summary>
    public interface IDtmContainerEnvironmentFdt3
    {
        IEnvironment Environment { get; }

        ICallbackQueue CallbackQueue { get; }

        IDtmRuntimeProject FrameProject { get; }

        IChildDtmEventDispatcher ChildDtmEventDispatcher { get; }
    }
}
