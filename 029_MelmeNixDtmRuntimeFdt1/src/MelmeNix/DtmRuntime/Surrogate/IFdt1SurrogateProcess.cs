using Interop.NativeUtilities;

namespace MelmeNix.DtmRuntime.Surrogate
{
    /// <summary>
    /// A surrogate process that hosts FDT 1.2 COM DTMs out of the frame's process, reached through its native
    /// surrogate controller.
    /// </summary>
    internal interface IFdt1SurrogateProcess
    {
        IFdt1SurrogateController SurrogateController { get; }

        System.Diagnostics.Process SurrogateProcess { get; }

        /// <summary>
        /// Stops the surrogate process; with async true the wait for its end runs on a pool thread.
        /// </summary>
        void Shutdown(bool async = false);
    }
}
