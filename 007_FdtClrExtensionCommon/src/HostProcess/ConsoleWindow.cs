using System;
using System.Globalization;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// The host process's log of its own state changes (server start, shutdown signals). It
    /// writes to the process's standard output with the time of each line.
    /// </summary>
    internal static class ConsoleWindow
    {
        private static readonly object SyncLock = new object();

        public static void WriteLine(string text)
        {
            lock (SyncLock)
            {
                Console.WriteLine(string.Format(CultureInfo.InvariantCulture, "{0:HH:mm:ss.fff} {1}", DateTime.Now, text));
            }
        }
    }
}
