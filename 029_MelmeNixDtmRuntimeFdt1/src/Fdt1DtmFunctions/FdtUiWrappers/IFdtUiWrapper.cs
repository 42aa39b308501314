namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers
{
    using MelmeNix.Runtime.Exceptions;

    /// <summary>
    /// Interface which a FDT UI object wrapper has to satisfy.
    /// </summary>
    internal interface IFdtUiWrapper
    {
        /// <summary>
        /// Interface to initialize the FDT PCO DKM UI.
        /// </summary>
        /// <param name="iD">ID</param>
        /// <param name="profile">used FDT profile</param>
        /// <returns>Exception in case of a problem or null.</returns>
        DTMException Init(string iD, string profile);

        /// <summary>
        /// Notifies to prepare for garbage collection.
        /// </summary>
        /// <returns> true if preparation was done, otherwise false.</returns>
        bool PrepareToRelease();
    }
}
