using Fdt.Deployment;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// An FDT 2 DTM found while the catalog is built, with its loaded info builder; a handler may leave it out of the
    /// catalog.
    /// </summary>
    internal class FoundFdt2DtmLoadedEventArgs : FoundDtmLoadedEventArgs
    {
        public FoundFdt2DtmLoadedEventArgs(DtmManifest manifest, IDtmInfoBuilder infoBuilder)
            : base(manifest.DtmInfoBuilderRef?.AssemblyInfo?.Name)
        {
            Manifest = manifest;
            InfoBuilder = infoBuilder;
        }

        public DtmManifest Manifest { get; }

        public IDtmInfoBuilder InfoBuilder { get; }

        public override int MajorFdtVersion => 2;
    }
}
