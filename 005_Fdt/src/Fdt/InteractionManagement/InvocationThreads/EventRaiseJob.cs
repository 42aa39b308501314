/*
 * Runs every delegate of a captured invocation list with one shared argument array, one after
 * another, as a queued job. When a handler throws, the exception is reported to the event logger
 * if one is present, and the remaining handlers still run. The methods that completed are then
 * reported together in a single EventForwarded call.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.InvocationThreads
{
    internal class EventRaiseJob : IInvokeJob
    {
        private readonly IEventLogger _eventLogger;
        private readonly Delegate[] _invocationList;
        private readonly Object[] _arguments;

        public EventRaiseJob(IEventLogger eventLogger, Delegate[] invocationList, Object[] arguments)
        {
            _eventLogger = eventLogger;
            _invocationList = invocationList;
            _arguments = arguments;
        }

        public void DoExecute()
        {
            // Stays null when no logger is given, so successful calls are not recorded at all in
            // that case.
            List<MethodInfo> invokedEvents = null;

            if (_eventLogger != null)
            {
                invokedEvents = new List<MethodInfo>();
            }

            foreach (var invocation in _invocationList)
            {
                try
                {
                    // DynamicInvoke wraps an exception thrown inside a handler in
                    // TargetInvocationException, the only type caught here; other exceptions, such
                    // as an argument count mismatch, leave DoExecute and skip the remaining
                    // handlers.
                    invocation.DynamicInvoke(_arguments);
                    if (invokedEvents != null)
                    {
                        invokedEvents.Add(invocation.Method);
                    }
                }
                catch (TargetInvocationException ee)
                {
                    if (_eventLogger != null)
                    {
                        _eventLogger.ReportException(ee, invocation.Method);
                    }
                }
            }

            if (_eventLogger != null && invokedEvents != null)
            {
                _eventLogger.EventForwarded(invokedEvents.ToArray());
            }
        }
    }
}
