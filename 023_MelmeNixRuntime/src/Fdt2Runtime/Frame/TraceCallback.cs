/*
 * Traces events for one DTM. Each traced event is written as a LogEvent when its type passes the
 * filter. Error or critical events also raise the DTM error event, whether or not they were
 * logged. The filter comes from GetFdt2TraceLevel applied to the default set of levels.
 */
using System;
using System.Globalization;
using System.Runtime.Serialization;
using System.Linq;
using Fdt.Frame;
using Fdt.InteractionManager;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame
{
    internal class TraceCallback : BaseAspects, ITrace
    {
        /// <summary>
        /// The default level set handed to GetFdt2TraceLevel when the filter is built.
        /// </summary>
        private const TraceEventType DefaultTraceLevel = TraceEventType.Info | TraceEventType.Warning | TraceEventType.Error | TraceEventType.Critical | TraceEventType.Intern;

        private readonly TraceEventType _traceEventTypeFilter;
        private readonly string _dtmId;
        private readonly string _guiLabel;
        private readonly DTMProxyEvents _events;

        public TraceCallback(BaseAspects baseAspects)
            : base(baseAspects)
        {
            // Takes the DTM id, GUI label and event source from the container resolved through
            // IoC.
            IDtmContainer dtmContainer = IocContainer.Resolve<IDtmContainer>();
            _dtmId = dtmContainer.DtmId;
            _guiLabel = dtmContainer.SystemGuiLabel;
            _events = dtmContainer.Events;

            _traceEventTypeFilter = GetFdt2TraceLevel(DefaultTraceLevel);
        }

        /// <summary>
        /// Used without a container: the label stays empty and _events stays null, so error events
        /// are only logged, never raised.
        /// </summary>
        public TraceCallback(BaseAspects baseAspects, string dtmId)
            : base(baseAspects)
        {
            _dtmId = dtmId;
            _guiLabel = string.Empty;
            _traceEventTypeFilter = GetFdt2TraceLevel(DefaultTraceLevel);
        }

        public void TraceEvent(TraceEventType eventType, string classification, string message, params ISerializable[] data)
        {
            if (IsLevelSet(eventType))
            {
                // OfType<object> skips null entries, so a null element of data does not reach the
                // log.
                LogDtmEvent(ToLogEventType(eventType), message, data.OfType<object>().ToArray());
            }

            if (IsErrorEvent(eventType))
            {
                RaiseDtmErrorEvent(message);
            }
        }

        public void TraceEvent(TraceEventType eventType, string classification, string message)
        {
            if (IsLevelSet(eventType))
            {
                LogDtmEvent(ToLogEventType(eventType), message);
            }

            if (IsErrorEvent(eventType))
            {
                RaiseDtmErrorEvent(message);
            }
        }

        /// <summary>
        /// Picks the most severe level present: Error or Critical gives error, then Warning, Info
        /// and Intern in turn, so Warning|Info maps to warning. A type with none of these bits
        /// throws.
        /// </summary>
        internal static LogEventTypeEnum ToLogEventType(TraceEventType eventType)
        {
            if (IsErrorEvent(eventType))
            {
                return LogEventTypeEnum.error;
            }

            if ((eventType & TraceEventType.Warning) != 0)
            {
                return LogEventTypeEnum.warning;
            }

            if ((eventType & TraceEventType.Info) != 0)
            {
                return LogEventTypeEnum.info;
            }

            if ((eventType & TraceEventType.Intern) != 0)
            {
                return LogEventTypeEnum.intern;
            }

            throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture, "Invalid TraceEventType with value {0}.", (int)eventType));
        }

        private void LogDtmEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            LogEvent logEvent = new LogEvent
            {
                Type = eventType,
                DtmId = _dtmId,
                DtmSystemGuiLabel = _guiLabel,
                Message = message,
                Data = parameters,
            };

            LogEvent(logEvent);
        }

        private static bool IsErrorEvent(TraceEventType eventType)
        {
            return (eventType & (TraceEventType.Critical | TraceEventType.Error)) != 0;
        }

        private bool IsLevelSet(TraceEventType eventType)
        {
            // Every bit of eventType must be in the filter, and zero never passes: with a filter
            // of Error|Warning, Error passes but Error|Info does not.
            return eventType != 0 && (eventType & _traceEventTypeFilter) == eventType;
        }

        private void RaiseDtmErrorEvent(string message)
        {
            // Null when the id-only constructor was used, in which case nothing is raised.
            if (_events != null)
            {
                _events.OnDtmError(this, _dtmId, message);
            }
        }
    }
}
