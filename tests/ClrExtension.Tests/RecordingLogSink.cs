using System.Collections.Concurrent;
using System.Collections.Generic;
using Fdt.InteractionManagement.Logging.LogEntries;
using Fdt.InteractionManagement.Logging.Sinks;

namespace ClrExtension.Tests
{
    /// <summary>
    /// A log sink the interaction manager loads from its configuration; it keeps the entries
    /// by the configuration string it was initialized with.
    /// </summary>
    public class RecordingLogSink : ILogSink
    {
        public static readonly ConcurrentDictionary<string, BlockingCollection<LogEntry>> Entries = new ConcurrentDictionary<string, BlockingCollection<LogEntry>>();

        private BlockingCollection<LogEntry> _entries;

        public void Initialize(string configuration)
        {
            _entries = Entries.GetOrAdd(configuration, key => new BlockingCollection<LogEntry>());
        }

        public void Log(IEnumerable<LogEntry> logEntries)
        {
            foreach (var logEntry in logEntries)
            {
                _entries.Add(logEntry);
            }
        }

        public void Dispose()
        {
        }
    }
}
