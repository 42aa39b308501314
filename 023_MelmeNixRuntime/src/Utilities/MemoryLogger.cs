using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Keeps the last lines about the life time of DTM containers in memory (and traces them), for diagnosis.
    /// </summary>
    public sealed class MemoryLogger
    {
        private const int Capacity = 1000;
        private static readonly MemoryLogger instance = new MemoryLogger();
        private readonly Queue<string> lines = new Queue<string>();

        public static MemoryLogger Instance
        {
            get { return instance; }
        }

        public void Log(string message)
        {
            lock (lines)
            {
                if (lines.Count == Capacity)
                {
                    lines.Dequeue();
                }

                lines.Enqueue(DateTime.Now.ToString("HH:mm:ss.fff") + " " + message);
            }

            System.Diagnostics.Trace.WriteLine(message, "MemoryLogger");
        }

        /// <summary>The kept lines, oldest first.</summary>
        public string[] GetLines()
        {
            lock (lines)
            {
                return lines.ToArray();
            }
        }
    }
}
