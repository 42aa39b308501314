using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Base of the FDT 1.2 runtime's components: the shared aspects of <see cref="BaseAspectsCore"/>, logged under
    /// the FDT 1.2 runtime's module name.
    /// </summary>
    internal abstract class BaseAspectsFdt1 : BaseAspectsCore
    {
        protected BaseAspectsFdt1(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        protected override string LogSource
        {
            get { return InternalModuleInfo.ModuleName; }
        }

        /// <summary>Starts a program as a child process, without a window when <paramref name="noWindow"/> is set.</summary>
        protected System.Diagnostics.Process StartChildProcess(string fileName, string arguments, bool noWindow)
        {
            return StartChildProcess(new System.Diagnostics.ProcessStartInfo(fileName, arguments) { UseShellExecute = false, CreateNoWindow = noWindow });
        }
    }
}
