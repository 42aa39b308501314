using System;

namespace MelmeNix.Runtime.Fdt1Runtime.PlatformDependent
{
    /// <summary>
    /// This interface must be provided for platform-dependent adaption
    /// </summary>
    internal interface IPlatformFactory : IDisposable
    {
        /// <summary>
        /// Disposing the platform factory ends the use of its COM factory.
        /// </summary>
        IComFactory ComFactory { get; }
    }
}
