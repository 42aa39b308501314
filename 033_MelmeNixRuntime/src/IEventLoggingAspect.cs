using System;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The event logging aspect is implemented by the frame for consumption by an application. It allows access
    /// to the frame portion of the event log.
    /// </summary>
    /// <remarks>
    /// Implemented by the frame.
    /// </remarks>
    public interface IEventLoggingAspect
    {
        /// <summary>
        /// Logging of an event.
        /// </summary>
        /// <param name="eventType">Type of the event<see cref="LogEventTypeEnum" /></param>
        /// <param name="eventSource">Source of the event</param>
        /// <param name="message">Text message describing the event.</param>
        void LogEvent(LogEventTypeEnum eventType, string eventSource, string message);

        /// <summary>
        /// Logging of an event.
        /// </summary>
        /// <param name="eventType">Type of the event<see cref="LogEventTypeEnum" /></param>
        /// <param name="eventSource">Source of the event</param>
        /// <param name="message">Text message describing the event.</param>
        /// <param name="parameters">Optional parameters that might be added to the message.</param>
        void LogEvent(LogEventTypeEnum eventType, string eventSource, string message, params Object [] parameters);

        /// <summary>
        /// Logging of an event.
        /// </summary>
        /// <param name="eventData">The event to log.</param>
        /// <remarks>
        /// The event data is consumed.
        /// </remarks>
        void LogEvent(LogEvent eventData);

        /// <summary>
        /// Notify the shell that an audit trail entry has occurred.
        /// </summary>
        /// <param name="eventData">Audit trail event.</param>
        void NotifyAuditTrail(AuditTrailEvent eventData);
    }
}
