#region Using Directives

using MelmeNix.Runtime.Callbacks;

#endregion

namespace MelmeNix.Runtime.Fdt2Runtime {
    /// <summary>
    ///   Handle a 'fdt2' triggered log event if possible.
    ///   Such an event will be passed as a 'LogEvent' to the event logging aspect, regardless
    ///   its <code> IsLoggingEnabled</code> property.
    /// </summary>
    internal class EventLogger : BaseAspects, ILogEventListener {
        /// <summary>
        ///   Initializes a new instance of the <see cref="EventLogger" /> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        public EventLogger(BaseAspects baseAspects) : base(baseAspects) {
        }

        /// <summary>
        ///   Log an event that has been triggered by fdt2.
        /// </summary>
        /// <param name="eventData">The event data.</param>
        void ILogEventListener.LogEvent(LogEvent eventData) {
            // When no logging aspect is set, the event is dropped without any notice.
            if (EventLoggingAspect != null) {
                EventLoggingAspect.LogEvent(eventData);
            }
        }

        /// <summary>
        ///   Notifies for AuditTrail events (called by fdt2-static function providers).
        /// </summary>
        /// <param name="eventData">The event data.</param>
        public void NotifyAuditTrail(AuditTrailEvent eventData) {
            // When no logging aspect is set, audit trail events are dropped in the same way.
            if (EventLoggingAspect != null) {
                EventLoggingAspect.NotifyAuditTrail(eventData);
            }
        }
    }
}
