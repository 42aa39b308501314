using System;
using System.Globalization;
using System.Linq;
using System.Runtime.Serialization;
using Fdt.Frame;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    /// <summary>
    /// Realiziert die eigentlichen Aufrufe zur Traceausgabe.
    /// </summary>
    internal class TraceCallback : BaseAspectsFdt2, ITrace
    {
        /// <summary>
        /// Bit mask of the levels that get logged, read from the settings with Verbose as the
        /// default.
        /// </summary>
        private readonly TraceEventType traceLevel;
        private readonly string dtmTag;
        private readonly string additionalInfo;
        private readonly DTMProxyEvents proxyEvents;

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="TraceCallback"/>-Klasse.
        /// </summary>
        public TraceCallback(IBaseAspects aspects) :
            base(aspects)
        {
            IDtmContainer container = IocContainer.Resolve<IDtmContainer>();
            dtmTag = container.DtmId;
            additionalInfo = container.SystemGuiLabel;
            // Direct cast: the container's events must be DTMProxyEvents, otherwise construction
            // throws.
            proxyEvents = (DTMProxyEvents) container.Events;
            traceLevel = InternalFactoryFdt2.GetFdt2TraceLevel(Settings, TraceEventType.Verbose);
        }

        /// <summary>
        /// Initialisiert eine neue Instanz der <see cref="TraceCallback"/>-Klasse.
        /// </summary>
        public TraceCallback(IBaseAspects aspects, string sender) 
            : base(aspects)
        {
            // Created for a named sender without proxy events, so errors are logged but raise no
            // driver-error event.
            dtmTag = sender;
            additionalInfo = string.Empty;
            traceLevel = InternalFactoryFdt2.GetFdt2TraceLevel(Settings, TraceEventType.Verbose);
        }

        /// <summary>Generates a Trace Event.</summary>
        /// <param name="eventType">Specifies the type of trace being emitted.</param>
        /// <param name="id">Property is no longer used.</param>
        /// <param name="format">The format string to apply to the source and id parameters.</param>
        /// <param name="args">A collection of serializable objects containing data about the event.</param>
        public void TraceEvent(TraceEventType eventType, string id, string format, params ISerializable[] args)
        {
            if (ThisEventLevelIsEnabled(eventType))
            {
                // ISerializable arguments are turned into plain objects for the log formatter.
                LogEvent(ToLogEventType(eventType), format,
                         args.OfType<object>().ToArray());
            }

            // Critical and display-worthy exceptions raise a driver error even when their level is
            // not logged.
            if (ThisEventIsException(eventType))
            {
                OnDtmError(format);
            }
        }

        /// <summary>Generates a Trace Event.</summary>
        /// <param name="eventType">Specifies the type of trace being emitted.</param>
        /// <param name="id">Property is no longer used.</param>
        /// <param name="format">The format string to apply to the source and id parameters.</param>
        public void TraceEvent(TraceEventType eventType, string id, string format)
        {
            if (ThisEventLevelIsEnabled(eventType))
            {
                LogEvent(ToLogEventType(eventType), format, new object[0]);
            }

            if (ThisEventIsException(eventType))
            {
                OnDtmError(format);
            }
        }

        /// <summary>
        /// Wandelt einen FDT 2-Traceeventtyp in einen Logeventtyp um.
        /// </summary>
        /// <exception cref="InvalidOperationException">Ungültiger TraceType.</exception>
        internal static LogEventTypeEnum ToLogEventType(TraceEventType eventType)
        {
            // Exception types are checked first, so a value that combines them with Error still
            // maps to exception severity.
            if (ThisEventIsException(eventType))
            {
                return LogEventTypeEnum.ExceptionSeverity;
            }

            if ((eventType & TraceEventType.Error) != 0)
            {
                return LogEventTypeEnum.Error;
            }

            if ((eventType & TraceEventType.Warning) != 0)
            {
                return LogEventTypeEnum.WarnningHigh;
            }

            if ((eventType & TraceEventType.Information) != 0)
            {
                return LogEventTypeEnum.InformationFirst;
            }

            if ((eventType & TraceEventType.Verbose) != 0)
            {
                return LogEventTypeEnum.Verbose;
            }

            // A type with none of the known bits throws here;
            // ThisEventLevelIsEnabled must filter such types out beforehand.
            throw new InvalidOperationException(string.Format(CultureInfo.InvariantCulture,
                                                              Resources.DtmRuntimeFdt2Resources.InvalidOperationExceptionInvalidTraceType,
                                                              (int) eventType));
        }

        private void LogEvent(LogEventTypeEnum eventType, string format, object[] data)
        {
            LogEvent logEvent = new LogEvent
                                {
                                    Type = eventType,
                                    Source = Resources.DtmRuntimeFdt2Resources.FdtTraceSource,
                                    DtmId = dtmTag,
                                    DtmSystemGuiLabel = additionalInfo,
                                    Message = format, 
                                    Data = data
                                };

            LogEvent(logEvent);
        }

        private static bool ThisEventIsException(TraceEventType eventType)
        {
            return (eventType & (TraceEventType.Critical | TraceEventType.ExceptionToDisplay)) != 0;
        }

        private bool ThisEventLevelIsEnabled(TraceEventType eventType)
        {
            // An event is logged only when all of its bits lie inside the configured mask; for
            // example, Error|Warning against a mask of only Error is not logged.
            return (eventType != TraceEventType.Disabled) && (eventType & traceLevel) == eventType;
        }

        private void OnDtmError(string message)
        {
            if (proxyEvents != null)
            {
                proxyEvents.OnDtmError(this, dtmTag, message);
            }
        }
    }
}
