using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Fdt2Runtime.Frame;
using System;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    /// <summary>
    /// This may not be mutable or even readonly but not at the time this interface is needed.
    /// </summary>
    interface IFdt2DtmContainerEnvironment
    {
        /// <summary>
        /// Process-wide services every plug-in container shares; the instances may be replaced
        /// before first use.
        /// </summary>
        IEnvironment Environment { get; }
        /// <summary>
        /// Queue used to run plug-in callbacks on separate threads.
        /// </summary>
        ICallbackQueue CallbackQueue { get; }
        EventDispatcher EventDispatcher { get; }
        FrameProject FrameProject { get; }
    }
}
