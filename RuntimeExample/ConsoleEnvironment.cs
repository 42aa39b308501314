using System;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace RuntimeExample
{
    /// <summary>
    /// The caller's environment: its database, a log listener that prints the runtime's messages, the user interface it
    /// is given (none: DTM windows and dialogs are not offered; the example gives it one on the console) and a single
    /// user.
    /// </summary>
    public sealed class ConsoleEnvironment : IEnvironment, IMultiUserEnvironment, ILogEventListener
    {
        public ConsoleEnvironment(IDBAdapter2 database, bool verbose)
        {
            Database = database;
            Verbose = verbose;
        }

        public IDBAdapter2 Database { get; }

        public bool Verbose { get; set; }

        public IEnvironmentGui EnvironmentGui { get; set; }

        public IMultiUserEnvironment MultiUserEnvironment => this;

        public bool DTMDataSynchronizationFailed(string dtmId)
        {
            Console.WriteLine("  [environment] data of DTM {0} could not be synchronized", dtmId);
            return false;
        }

        public void LogEvent(LogEvent eventData)
        {
            if (eventData == null)
            {
                return;
            }

            bool important = eventData.Type == LogEventTypeEnum.Error || eventData.Type == LogEventTypeEnum.Warning;
            if (Verbose || important)
            {
                Console.WriteLine("  [log {0}] {1}: {2}", eventData.Type, eventData.Source, eventData.Message);
            }
        }

        public void NotifyAuditTrail(AuditTrailEvent eventData)
        {
            if (Verbose && eventData != null)
            {
                Console.WriteLine("  [audit] {0}", eventData);
            }
        }
    }
}
