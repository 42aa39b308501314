// Stand-in for the FDT 3 CLR extension: the frame's object loader over the CLR extensions installed on the system.
using System.Collections.Generic;

namespace Fdt.ClrExtension
{
    public interface IClrExtensionManager : IObjectLoader
    {
        void Initialize(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests);
    }
}
