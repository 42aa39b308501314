using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Keeps the child processes the FDT 3 runtime's CLR extensions start (surrogate processes) and ends those still
    /// running when it is disposed. (The frame registered its own. With the stand-in CLR
    /// extension no process is started.)
    /// </summary>
    internal sealed class ChildProcessManagerFdt3 : IChildProcessManager, IDisposable
    {
        private readonly List<Process> processes = new List<Process>();

        public void RegisterChildProcess(Process process)
        {
            if (process == null)
            {
                return;
            }

            lock (processes)
            {
                processes.Add(process);
            }
        }

        public void Dispose()
        {
            lock (processes)
            {
                foreach (Process process in processes)
                {
                    try
                    {
                        if (!process.HasExited)
                        {
                            process.Kill();
                        }
                    }
                    catch (InvalidOperationException)
                    {
                    }
                    catch (System.ComponentModel.Win32Exception)
                    {
                    }
                }

                processes.Clear();
            }
        }
    }
}
