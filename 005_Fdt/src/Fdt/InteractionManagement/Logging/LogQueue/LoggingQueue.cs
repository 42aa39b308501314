using System.Collections.Generic;
using System.Threading;
using Fdt.InteractionManagement.Logging.Exceptions;
using Fdt.InteractionManagement.Logging.LogEntries;
using Fdt.InteractionManagement.Logging.Sinks;
using System;
using System.Diagnostics.CodeAnalysis;

namespace Fdt.InteractionManagement.Logging.LogQueue
{
    /// <summary>
    /// Batches log entries and writes them to every sink on one background thread that starts with
    /// the first entry.
    /// </summary>
    internal class LoggingQueue : ILoggingQueue
    {
        private const Int32 ThreadEndMilliSecondsTimeOut = Timeout.Infinite;

        private readonly IList<ILogSink> _logSinks;
        private readonly Queue<LogEntry> _logEntriesQueue;
        private readonly Object _logEntriesQueueLock;

        private readonly Thread _workingThread;
        private readonly AutoResetEvent _logEntryAddedEvent;
        private Boolean _running;


        public LoggingQueue(IEnumerable<ILogSink> logSinks)
        {
            _logSinks = new List<ILogSink>(logSinks);
            _logEntriesQueue = new Queue<LogEntry>();
            _logEntriesQueueLock = new Object();
            _running = false;
            _logEntryAddedEvent = new AutoResetEvent(false);
            _workingThread = new Thread(LoggingThreadStart)
            {
                Name = "Logging Queue Working Thread",
                IsBackground = true
            };
        }

        public void AddEntryToQueue(LogEntry logEntry)
        {
            if (logEntry == null)
            {
                throw new ArgumentNullException("logEntry");
            }

            // The check of _running is not locked, so two threads adding the first entry at once
            // could both try to start the thread.
            if (!_running)
            {
                StartWorkingThread();
            }

            lock (_logEntriesQueueLock)
            {
                _logEntriesQueue.Enqueue(logEntry);
            }

            // An AutoResetEvent can record only one pending signal, but the worker drains the
            // whole queue each time it wakes, so entries added in a burst are not lost.
            _logEntryAddedEvent.Set();
        }

        /// <summary>
        /// The thread is stopped before the event is closed and the sinks are disposed, so no write
        /// is still running against a disposed sink.
        /// </summary>
        public void Dispose()
        {
            StopWorkingThread();

            _logEntryAddedEvent.Close();
            foreach (var logSink in _logSinks)
            {
                logSink.Dispose();
            }
            _logSinks.Clear();
        }

        /// <summary>
        /// Start the working thread.
        /// </summary>
        private void StartWorkingThread()
        {
            if (!_running)
            {
                _running = true;
                _workingThread.Start();
            }
        }

        /// <summary>
        /// Stop the working thread when still running and wait for the thread
        /// till it ended.
        /// </summary>
        private void StopWorkingThread()
        {
            if (_running)
            {
                _running = false;
                _logEntryAddedEvent.Set();
                // The timeout is Infinite, so Dispose blocks until the current batch has finished
                // writing.
                _workingThread.Join(ThreadEndMilliSecondsTimeOut);
            }
        }

        /// <summary>
        /// This is the working thread that started by the first <see cref="AddEntryToQueue"/>.
        /// </summary>
        private void LoggingThreadStart()
        {
            LogEntry[] entries;

            // After _running is cleared, any entries already queued are drained before the
            // thread exits.
            while (_running)
            {
                // the working thread started by the this method, so wait for the first event which was added to the queue
                _logEntryAddedEvent.WaitOne();

                // dequeue all events in the queue and add to working entries
                if (_logEntriesQueue.Count != 0)
                {
                    lock (_logEntriesQueueLock)
                    {
                        // Copying and clearing under the lock lets producers keep adding entries
                        // while the sinks write the batch.
                        entries = new LogEntry[_logEntriesQueue.Count];
                        _logEntriesQueue.CopyTo(entries, 0);
                        _logEntriesQueue.Clear();
                    }

                    LogEntryToSinks(entries);
                }
            }

            lock (_logEntriesQueueLock)
            {
                entries = _logEntriesQueue.ToArray();
                _logEntriesQueue.Clear();
            }

            if (entries.Length != 0)
            {
                LogEntryToSinks(entries);
            }
        }
        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        private void LogEntryToSinks(IEnumerable<LogEntry> logEntries)
        {
            // Failed sink indexes are collected in ascending order and popped in reverse, so each
            // RemoveAt leaves the indexes still to be removed unchanged. For example, removing 3
            // and then 1 works, while removing 1 first would move index 3 to 2.
            Stack<Int32> disposeSinkList = null;

            for (Int32 i = 0; i < _logSinks.Count; i++)
            {
                ILogSink logSink = _logSinks[i];

                try
                {
                    logSink.Log(logEntries);
                }
                catch (LogEntryNotSupportedException)
                {
                    // no log will be done, but the log queue still runs
                }
                catch (LogEntrySaveException)
                {
                    // The LogSink throws exception, so dispose and remove the log sink.

                    if (disposeSinkList == null)
                    {
                        disposeSinkList = new Stack<int>();
                    }

                    disposeSinkList.Push(i);
                }
            }

            if (disposeSinkList != null)
            {
                while (disposeSinkList.Count != 0)
                {
                    Int32 index = disposeSinkList.Pop();
                    ILogSink logSink = _logSinks[index];
                    _logSinks.RemoveAt(index);
                    try
                    {
                        logSink.Dispose();
                    }
                    catch (System.IO.IOException)
                    {
                        // the sink is removed anyway
                    }
                    catch (System.Data.Common.DbException)
                    {
                        // the sink is removed anyway
                    }
                    catch (Exception)
                    {
                        // the sink is removed anyway
                    }
                }
            }
        }
    }
}
