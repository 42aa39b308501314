namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using System;
    using System.Threading;

    using Fdt.InteractionManagement.Configuration;

    /// <summary>
    /// An entry of the interaction manager's log: which interactor logged it, when and on which
    /// thread.
    /// </summary>
    public abstract class LogEntry
    {
        public uint InteractorId { get; set; }

        public string InterfaceName { get; set; }

        public LogLevel Level { get; set; }

        public DateTime TimeStamp { get; private set; }

        public int ThreadId { get; private set; }

        /// <summary>
        /// Records the time and the thread the entry is made on.
        /// </summary>
        public void InitializeContext()
        {
            TimeStamp = DateTime.Now;
            ThreadId = Thread.CurrentThread.ManagedThreadId;
        }
    }
}
