// Stand-in for the FDT CLR extension API: keeps track of the child (surrogate) processes a frame starts.
using System.Diagnostics;

namespace Fdt.ClrExtension
{
    public interface IChildProcessManager
    {
        void RegisterChildProcess(Process process);
    }
}
