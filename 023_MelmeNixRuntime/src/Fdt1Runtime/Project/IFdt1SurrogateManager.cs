using Ralronex.Fdt100;
using System;
using MelmeNix.DtmRuntime.Surrogate;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// This interface is used by the DTMcontainer to {de}reference Fdt1.2x DTMs.
    /// </summary>
    internal interface IFdt1SurrogateManager : IDisposable
    {
        /// <summary>
        /// Each plug-in runs in a surrogate process, which is returned through processWrapper.
        /// </summary>
        IDtm CreateDtm(string progId, Guid systemTag, out IFdt1SurrogateProcess processWrapper);
        /// <summary>
        /// Call this once for each created system tag.
        /// </summary>
        void CleanupDtm(Guid systemTag);
    }
}
