namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using Ralronex.Fdt100;
    using System;
    using MelmeNix.DtmRuntime.Surrogate;

    /// <summary>
    /// This interface enables the development of alternative impelemtations of FDT/COM DTM surrogates. 
    /// <para />
    /// A factory implementation is used by the <see cref="Fdt1ProcessWrapper"/>
    /// during instantiation of new DTMs.
    /// </summary>
    internal interface IFdt1SurrogateProcessFactory
    {
        /// <summary>
        /// The frams creates a surrogate, empowered to create new instances of Fdt1.2x COM DTMs.
        /// </summary>
        /// <returns>A wrapper object for FDT/COM surrogate instantiation</returns>
        IFdt1SurrogateProcess CreateFdt1Surrogate();

        /// <summary>
        /// Communicates to the surrogate the interface type it will be asked to export and calls <code>Marshal.ThrowExceptionForHR</code> instead of returning HRESULT values
        /// </summary>
        /// <param name="iid">An interface the surrogate will be asked for</param>
        void RegisterPrivateInterface(Guid iid);
    }
}
