using System;
using System.Collections.Generic;
using System.Diagnostics;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Keeps the child processes the FDT 2 runtime's CLR extension starts (surrogate processes) and ends those still
    /// running when it is disposed (the frame registered its own; without one the CLR extension cannot start).
    /// </summary>
    internal sealed class ChildProcessManagerFdt2 : IChildProcessManager, Fdt.ClrExtension.IChildProcessManager, IDisposable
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
