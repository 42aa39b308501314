using System;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.Interactors.MethodInteractors
{
    /// <summary>
    /// Raises an event of a wrapped object to the interactor's subscribers: the handlers run on
    /// the invocation thread, not on the thread of the wrapped object.
    /// </summary>
    internal class EventInteractor : InvokeInteractorBase, IEventInteractor
    {
        private readonly IInfrastructureService _infrastructureService;

        public EventInteractor(IInfrastructureService infrastructureService, InteractorBase caller)
            : base(infrastructureService, caller)
        {
            _infrastructureService = infrastructureService;
        }

        public EventInteractor(IInfrastructureService infrastructureService, uint interactorId, string interfaceName)
            : base(infrastructureService, interactorId, interfaceName)
        {
            _infrastructureService = infrastructureService;
        }

        public void EventInvoke(string eventName, Delegate handler, params object[] arguments)
        {
            // No subscriber, nothing to raise.
            if (handler == null)
            {
                return;
            }

            IEventLogger logger = GetEventLogger();
            if (logger != null)
            {
                logger.RaiseEvent(eventName, arguments);
            }

            _infrastructureService.InvokeJobHandler.AddEventRaiseJob(logger, handler.GetInvocationList(), arguments);
        }
    }
}
