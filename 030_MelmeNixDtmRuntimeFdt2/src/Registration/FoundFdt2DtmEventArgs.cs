using Fdt.Deployment;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// An FDT 2 DTM found while the catalog is built, before its info builder is loaded; a handler may leave it out of
    /// the catalog.
    /// </summary>
    internal class FoundFdt2DtmEventArgs : FoundDtmEventArgs
    {
        public FoundFdt2DtmEventArgs(DtmManifest manifest)
            : base(manifest.DtmInfoBuilderRef?.AssemblyInfo?.Name)
        {
            Manifest = manifest;
        }

        public DtmManifest Manifest { get; }

        public override int MajorFdtVersion => 2;
    }
}
