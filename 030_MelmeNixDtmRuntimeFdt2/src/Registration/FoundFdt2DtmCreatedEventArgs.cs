using Fdt.Deployment;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    /// <summary>
    /// The info builder of an FDT 2 DTM was created (before it is initialized): a handler may change the DTM's init
    /// data that the info builder is initialized with.
    /// </summary>
    internal class FoundFdt2DtmCreatedEventArgs : FoundDtmCreatedEventArgs
    {
        public FoundFdt2DtmCreatedEventArgs(DtmManifest manifest, IDtmInfoBuilder infoBuilder)
            : base(manifest.DtmInfoBuilderRef?.AssemblyInfo?.Name, manifest.DtmInfoBuilderRef?.ClassName)
        {
            Manifest = manifest;
            InfoBuilder = infoBuilder;
            DtmInitData = manifest.DtmInitData;
        }

        public DtmManifest Manifest { get; }

        public IDtmInfoBuilder InfoBuilder { get; }

        public string DtmInitData { get; set; }

        public override int MajorFdtVersion => 2;
    }
}
