using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    /// <summary>
    /// A Frame Application logs events happening in Frame internally with LogEvent.
    /// The application then passes these event data to any Fdt.Frame.Logging.EventLogger object.
    /// </summary>
    public interface ILogEventListener
    {
        /// <summary>
        /// Logs a generic event.
        /// </summary>
        /// <param name="eventData">The event data to log.</param>
        void LogEvent(LogEvent eventData);

        /// <summary>
        /// Notifies about audit trail data.
        /// </summary>
        /// <param name="eventData">The audit trail data to notify about.</param>
        void NotifyAuditTrail(AuditTrailEvent eventData);
    }
}
