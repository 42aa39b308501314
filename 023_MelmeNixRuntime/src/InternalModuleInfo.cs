/*
 * Supplies the executing assembly's name as a log source and an extension method that wraps a
 * message and its parameters in a LogEvent and passes it to the event logging aspect.
 */
using System.Reflection;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// This class provides module specific information for logging purposes.
    /// </summary>
    internal static class InternalModuleInfo
    {
        internal static readonly string ModuleName = Assembly.GetExecutingAssembly().GetName().Name;

        /// <summary>
        /// Does nothing when aspects or its EventLoggingAspect is null; a non-null aspects object
        /// that is not an ILoggingAspectProvider makes the cast throw.
        /// </summary>
        internal static void LogEvent(this IBaseAspects aspects, LogEventTypeEnum logEventType, string message, params object[] param)
        {
            // Sanity check  
            if (aspects == null)
            {
                return;
            }

            ((ILoggingAspectProvider)aspects).EventLoggingAspect?.LogEvent(new LogEvent
            {
                Type = logEventType,
                Source = ModuleName,
                Message = message,
                Data = param
            });
        }
    }
}
