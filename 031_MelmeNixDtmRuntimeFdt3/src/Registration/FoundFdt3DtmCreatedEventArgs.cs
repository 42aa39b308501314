using Fdt.Deployment;
using Fdt.Dtm;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// The info builder of an FDT 3 DTM was created while the catalog is built; a handler may change the init data the
    /// info builder is initialized with.
    /// </summary>
    public class FoundFdt3DtmCreatedEventArgs : FoundDtmCreatedEventArgs
    {
        public FoundFdt3DtmCreatedEventArgs(DtmManifest manifest, IDtmInfoBuilder2 infoBuilder)
            : base(manifest.DtmInfoBuilderRef?.AssemblyInfo?.Name, manifest.DtmInfoBuilderRef?.ClassName)
        {
            Manifest = manifest;
            InfoBuilder = infoBuilder;
            DtmInitData = manifest.DtmInitData;
        }

        public DtmManifest Manifest { get; }

        public IDtmInfoBuilder2 InfoBuilder { get; }

        public string DtmInitData { get; set; }

        public override int MajorFdtVersion => 3;
    }
}
