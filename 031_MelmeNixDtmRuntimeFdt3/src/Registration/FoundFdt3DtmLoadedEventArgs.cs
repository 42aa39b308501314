using Fdt.Deployment;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Registration
{
    /// <summary>
    /// An FDT 3 DTM found while the catalog is built, with its loaded info builder; a handler may leave it out of the
    /// catalog.
    /// </summary>
    internal class FoundFdt3DtmLoadedEventArgs : FoundDtmLoadedEventArgs
    {
        public FoundFdt3DtmLoadedEventArgs(DtmManifest manifest, IDtmInfoBuilder2 infoBuilder)
            : base(manifest.DtmInfoBuilderRef?.AssemblyInfo?.Name)
        {
            Manifest = manifest;
            InfoBuilder = infoBuilder;
        }

        public DtmManifest Manifest { get; }

        public IDtmInfoBuilder2 InfoBuilder { get; }

        public override int MajorFdtVersion => 3;
    }
}
