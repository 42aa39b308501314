/*
 * Passes every log event and audit trail entry straight to the single listener given at
 * construction. The message overloads first build a LogEvent from their arguments, and as a
 * MarshalByRefObject with no lease the instance can be called across application domains.
 */
using System;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Hands the runtime's log events and audit trail entries on to the caller's <see cref="ILogEventListener"/>.
    /// </summary>
    internal sealed class EventLoggingAspect : MarshalByRefObject, IEventLoggingAspect
    {
        private readonly ILogEventListener listener;

        public EventLoggingAspect(ILogEventListener listener)
        {
            if (listener == null)
            {
                throw new ArgumentNullException("listener");
            }

            this.listener = listener;
        }

        public void LogEvent(LogEventTypeEnum eventType, string eventSource, string message)
        {
            // Passing null as the params array gives the event null Data.
            LogEvent(eventType, eventSource, message, null);
        }

        public void LogEvent(LogEventTypeEnum eventType, string eventSource, string message, params object[] parameters)
        {
            LogEvent(new LogEvent { Type = eventType, Source = eventSource, Message = message, Data = parameters });
        }

        public void LogEvent(LogEvent eventData)
        {
            listener.LogEvent(eventData);
        }

        public void NotifyAuditTrail(AuditTrailEvent eventData)
        {
            listener.NotifyAuditTrail(eventData);
        }

        /// <summary>
        /// A null lease means the remoting object never expires while its application domain lives.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }
    }
}
