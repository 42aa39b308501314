using System;
using System.Linq;
using System.Runtime.Serialization;

using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    using Fdt;
    using Fdt.Fits;
    using Fdt.Frame;

    /// <summary>
    ///     The FRAME implementation of ITrace
    /// </summary>
    internal class TraceCallback : BaseAspectsFdt3, ITrace
    {
        /// <summary>
        ///     The configured trace level
        /// </summary>
        private readonly TraceEventType _traceLevel;

        /// <summary>
        /// Driver id attached to every log entry written by this callback.
        /// </summary>
        private readonly string _dtmId;

        private readonly string _dtmSystemGuiLabel;

        /// <summary>
        ///     The FDT DTM events
        /// </summary>
        private readonly DTMProxyEvents _events;

        /// <summary>
        ///     Initializes a new instance of the <see cref="TraceCallback" /> class.
        /// </summary>
        public TraceCallback(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            // This constructor takes id, label and events from the resolved container. Error
            // events are only reported to the driver when the events object is set here.
            var dtm = IocContainer.Resolve<IDtmContainer>(true);
            this._dtmId = dtm.DtmId;
            this._dtmSystemGuiLabel = dtm.SystemGuiLabel;
            // Cast to the concrete events type so that OnDtmError can be raised.
            this._events = (DTMProxyEvents)dtm.Events;
            // The default mask allows all five levels; settings may narrow it.
            this._traceLevel = InternalFactoryFdt3.GetFdt3TraceLevel(Settings, TraceEventType.Critical | TraceEventType.Error | TraceEventType.Warning | TraceEventType.Information | TraceEventType.Verbose);
        }

        /// <summary>
        ///     Initializes a new instance of the <see cref="TraceCallback" /> class.
        /// </summary>
        /// <param name="dtmId">The DTM id.</param>
        public TraceCallback(IBaseAspects baseAspects, string dtmId)
            : base(baseAspects)
        {
            // This constructor sets no events object, so error events are only logged and never
            // reported to the driver.
            this._dtmId = dtmId;
            this._dtmSystemGuiLabel = string.Empty;
            this._traceLevel = InternalFactoryFdt3.GetFdt3TraceLevel(Settings, TraceEventType.Critical | TraceEventType.Error | TraceEventType.Warning | TraceEventType.Information | TraceEventType.Verbose);
        }

        /// <summary>
        ///     Writes a diagnostic message at the specified event type and with the specified identifier
        ///     into the log.
        /// </summary>
        /// <param name="eventType">
        ///     One of the Fdt.Frame.TraceEventType values specifying the event type of the
        ///     tracing event.
        /// </param>
        /// <param name="id">An identifier for the event.</param>
        /// <param name="message">A System.String to write.</param>
        /// <param name="data">An array of System.Runtime.Serialization.ISerializable objects.</param>
        public void TraceEvent(TraceEventType eventType, string id, string message, params ISerializable[] data)
        {
            // Logging and error reporting are independent. An error filtered out by the trace
            // level is still reported to the driver events.
            if (this.HandleEvent(eventType))
            {
                // Serializable data items are passed as plain objects.
                this.WriteMessage(ToLogEventType(eventType), message, data.OfType<object>().ToArray());
            }

            if (IsError(eventType))
            {
                this.HandleErrorEvent(message);
            }
        }

        /// <summary>
        ///     Writes a diagnostic message at the specified event type and with the specified identifier
        ///     into the log.
        /// </summary>
        /// <param name="eventType">
        ///     One of the Fdt.Frame.TraceEventType values specifying the event type of the
        ///     tracing event.
        /// </param>
        /// <param name="id">An identifier for the event.</param>
        /// <param name="message">A System.String to write.</param>
        public void TraceEvent(TraceEventType eventType, string id, string message)
        {
            if (this.HandleEvent(eventType))
            {
                this.WriteMessage(ToLogEventType(eventType), message, Array.Empty<object>());
            }

            if (IsError(eventType))
            {
                this.HandleErrorEvent(message);
            }
        }

        /// <summary>
        /// Picks the highest level present in a combined flag value, checking error, then warning,
        /// information and verbose. For example, Warning | Verbose maps to Warning, and zero maps
        /// to None.
        /// </summary>
        internal static LogEventTypeEnum ToLogEventType(TraceEventType eventType)
        {
            if (IsError(eventType))
            {
                return LogEventTypeEnum.Error;
            }

            if ((eventType & TraceEventType.Warning) != 0)
            {
                return LogEventTypeEnum.Warning;
            }

            if ((eventType & TraceEventType.Information) != 0)
            {
                return LogEventTypeEnum.Info;
            }

            if ((eventType & TraceEventType.Verbose) != 0)
            {
                return LogEventTypeEnum.Debug;
            }

            return LogEventTypeEnum.None;
        }

        /// <summary>
        /// Translates a web trace filter to a trace event type and then to a log level.
        /// </summary>
        internal static LogEventTypeEnum ToLogEventType(WebTraceLevel traceFilter)
        {
            return ToLogEventType(ToTraceEventType(traceFilter));
        }

        internal static TraceEventType ToTraceEventType(WebTraceLevel traceFilter)
        {
            var level = (TraceEventType)0;
            if ((traceFilter & WebTraceLevel.Verbose) != 0)
            {
                level |= TraceEventType.Verbose;
            }

            if ((traceFilter & WebTraceLevel.Message) != 0)
            {
                level |= TraceEventType.Error;
            }

            if ((traceFilter & WebTraceLevel.Warning) != 0)
            {
                level |= TraceEventType.Warning;
            }

            if ((traceFilter & WebTraceLevel.Error) != 0)
            {
                level |= TraceEventType.Error;
            }

            if ((traceFilter & (WebTraceLevel.CommunicationError | WebTraceLevel.CommunicationErrorDetail)) != 0)
            {
                level |= TraceEventType.Verbose;
            }

            return level;
        }

        private void WriteMessage(LogEventTypeEnum type, string message, object[] data)
        {
            var logEvent = new LogEvent()
            {
                Type = type,
                Source = "TraceCallback",
                DtmId = this._dtmId,
                DtmSystemGuiLabel = this._dtmSystemGuiLabel,
                Message = message,
                Data = data
            };

            base.LogEvent(logEvent);
        }

        /// <summary>
        ///     Verify if the event is just err.
        /// </summary>
        /// <param name="eventType">The event type.</param>
        /// <returns>
        ///     <c>true</c> if is an error message; otherwise <c>false</c>.
        /// </returns>
        private static bool IsError(TraceEventType eventType)
        {
            // True if either the Critical or the Error bit is set, even when other bits are also
            // present.
            return (eventType & (TraceEventType.Critical | TraceEventType.Error)) != 0;
        }

        /// <summary>
        ///     Verify if Fdt3 was configured to handle the input event.
        /// </summary>
        /// <param name="eventType">The event type.</param>
        /// <returns>
        ///     <c>true</c> if is an configured to handle this event; otherwise <c>false</c>.
        /// </returns>
        private bool HandleEvent(TraceEventType eventType)
        {
            // Every bit of the event must be enabled, so a mixed mask is dropped if any one of its
            // bits is disabled. Zero is never handled.
            return eventType != 0 && ((eventType & this._traceLevel) == eventType);
        }

        /// <summary>
        ///     Reports an error message to the Fdt3 DtmProxyEvents
        /// </summary>
        /// <param name="message">The message.</param>
        private void HandleErrorEvent(string message)
        {
            // Without an events object, nothing is raised and the call is a silent no-op.
            if (this._events != null)
            {
                this._events.OnDtmError(this, this._dtmId, message);
            }
        }
    }
}
