using System.Collections.Generic;

namespace Fdt.ClrExtension
{
    /// <summary>
    /// The FDT 3 runtime's object loader over the CLR extensions installed on the system; it is initialized with the
    /// runtime's child process manager and the CLR extension manifests before it loads DTM objects.
    /// </summary>
    internal interface IClrExtensionManager : IObjectLoader
    {
        void Initialize(MelmeNix.DtmRuntime.IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests);
    }
}
