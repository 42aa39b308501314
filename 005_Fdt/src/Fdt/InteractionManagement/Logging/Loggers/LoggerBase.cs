/*
 * Holds the queue, level, interactor id and interface name that the loggers share. It also gives
 * them the steps to build an entry: PrepareLogEntry stamps it, FormatMemberName names the member,
 * GetParameterInfos turns arguments into parameter infos, and AddToLog queues it.
 */
namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;
    using System.Linq;

    using Fdt.InteractionManagement.Configuration;
    using Fdt.InteractionManagement.Logging.LogEntries;
    using Fdt.InteractionManagement.Logging.LogQueue;
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// What the loggers share: the queue, the level, and the interactor the entries belong to.
    /// </summary>
    internal abstract class LoggerBase
    {
        private readonly ILoggingQueue _loggingQueue;
        private readonly uint _interactorId;
        private readonly string _interfaceName;

        protected LoggerBase(ILoggingQueue loggingQueue, LogLevel logLevel, uint interactorId, string interfaceName)
        {
            _loggingQueue = loggingQueue;
            LogLevel = logLevel;
            _interactorId = interactorId;
            _interfaceName = interfaceName;
        }

        protected LogLevel LogLevel { get; private set; }

        protected void PrepareLogEntry(LogEntry logEntry)
        {
            logEntry.InteractorId = _interactorId;
            logEntry.InterfaceName = _interfaceName;
            logEntry.Level = LogLevel;
            // Time and thread are taken here, so they belong to the thread that prepares the
            // entry.
            logEntry.InitializeContext();
        }

        /// <summary>
        /// Gives "Interface.Member". A lambda, whose compiled name is like "&lt;Member&gt;b__4_0",
        /// is named after the member that holds it.
        /// </summary>
        protected string FormatMemberName(string memberName)
        {
            // For "<GetParentNodes>b__4_0" the '>' sits at index 15, so Substring(1, 14) gives
            // "GetParentNodes"; with interface name "ITopology" the result is
            // "ITopology.GetParentNodes".
            if (memberName != null && memberName.StartsWith("<", StringComparison.Ordinal))
            {
                int end = memberName.IndexOf('>');
                // A '>' right after '<', or no '>' at all (IndexOf gives -1), leaves the name
                // unchanged.
                if (end > 1)
                {
                    memberName = memberName.Substring(1, end - 1);
                }
            }

            // A null member name gives the interface name followed by a dot.
            return _interfaceName + "." + memberName;
        }

        protected static IParameterInfo[] GetParameterInfos(object[] parameters)
        {
            if (parameters == null)
            {
                // A null array yields an empty one, so an entry never receives null parameters.
                return new IParameterInfo[0];
            }

            return parameters.Select(ParameterInfoFactory.Create).ToArray();
        }

        protected void AddToLog(LogEntry logEntry)
        {
            _loggingQueue.AddEntryToQueue(logEntry);
        }
    }
}
