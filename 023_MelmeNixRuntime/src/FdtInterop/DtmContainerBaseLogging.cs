/*
 * Extension methods build a LogEvent from an event type and message. When the container and its
 * DtmData are both non-null, they also copy the DtmId and use the XmlParameterTag as the GUI
 * label.
 */
namespace MelmeNix.Runtime.FdtInterop
{
    internal static class DtmContainerBaseLogging
    {
        public static LogEvent FormatLogDtmEvent(this DtmContainerBase dtmContainer, LogEventTypeEnum eventType, string message)
        {
            var result = new LogEvent
            {
                Type = eventType,
                Message = message
            };

            // A null container or null DtmData leaves both fields unset instead of throwing.
            if (dtmContainer != null && dtmContainer.DtmData != null)
            {
                result.DtmId = dtmContainer.DtmId;
                result.DtmSystemGuiLabel = dtmContainer.DtmData.XmlParameterTag;
            }

            return result;
        }

        /// <summary>
        /// Works like the first overload, but also stores the parameters array in Data.
        /// </summary>
        public static LogEvent FormatLogDtmEvent(this DtmContainerBase dtmContainer, LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            var result = new LogEvent
            {
                Type = eventType,
                Message = message,
                Data = parameters
            };

            if (dtmContainer != null && dtmContainer.DtmData != null)
            {
                result.DtmId = dtmContainer.DtmId;
                result.DtmSystemGuiLabel = dtmContainer.DtmData.XmlParameterTag;
            }

            return result;
        }
    }
}
