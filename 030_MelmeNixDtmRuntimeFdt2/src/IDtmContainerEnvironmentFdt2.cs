using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// What the FDT 2 DTM containers of a project share: the caller's environment, the project and the queues of the
    /// callbacks and child events.
    /// </summary>
    public interface IDtmContainerEnvironmentFdt2
    {
        IEnvironment Environment { get; }

        ICallbackQueue CallbackQueue { get; }

        IDtmRuntimeProject FrameProject { get; }

        IChildDtmEventDispatcher ChildDtmEventDispatcher { get; }
    }
}
