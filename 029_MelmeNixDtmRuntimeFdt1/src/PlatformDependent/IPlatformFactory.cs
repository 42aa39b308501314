namespace MelmeNix.DtmRuntime.Fdt1.PlatformDependent
{
    using System;

    /// <summary>
    /// The Interface that represents access to platform dependent topics used by the container.
    /// </summary>
    internal interface IPlatformFactory : IDisposable
    {
        /// <summary>
        /// Gets a reference to a com factory.
        /// </summary>
        IComFactory ComFactory { get; }
    }
}
