/*
 * Builds a LogEvent from an event type, message and extra data, sets its source to the executing
 * assembly's name, and hands it to the inherited EventLoggingAspect.
 */
using System;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Fdt2;

internal class EventLogBase : BaseAspects
{
    protected EventLogBase() : base()
    {
    }

    protected EventLogBase(IBaseAspects baseAspects) : base(baseAspects)
    {
    }

    protected void WriteLogEvent(LogEventTypeEnum eventType, String message, params object[] data)
    {
        // With no logging aspect attached, the event is dropped without error.
        if (EventLoggingAspect == null)
        {
            return;
        }

        LogEvent logEvent = new LogEvent
        {
            Type = eventType,
            Source = ExecutingAssemblyInfo.AssemblyName,
            Message = message,
            Data = data
        };

        EventLoggingAspect.LogEvent(logEvent);
    }
}
