using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers
{
    /// <summary>
    /// External control knows all platform dependent control wrappers...
    /// </summary>
    internal interface IFdtUiWrapper
    {
        /// <summary>
        /// The error is returned, not thrown; null means success.
        /// </summary>
        DTMException Init(string invokeId, string functionCall);
        /// <summary>
        /// False keeps the UI open.
        /// </summary>
        bool PrepareToRelease();
    }
}
