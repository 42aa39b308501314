using System;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// Raises an event of a wrapped object to the interactor's subscribers on the invocation
    /// thread.
    /// </summary>
    internal interface IEventInteractor
    {
        void EventInvoke(string eventName, Delegate handler, params object[] arguments);
    }
}
