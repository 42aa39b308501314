using System;
using System.Drawing;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Reads the manifest of one installed FDT 3 DTM and, through its info builder, the DTM's catalogue information.
    /// </summary>
    public interface IDtmManifestReaderFdt3 : IDisposable
    {
        event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;

        string DtmRootPath { get; }

        DtmManifest GetDtmManifest();

        IDtmInfoBuilder2 GetDtmInfoBuilder();

        FdtList<TypeInfo> GetSupportedTypes();

        FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid protocol, BusCategory bus);

        Icon GetFdtIcon(string name);

        Bitmap GetFdtBitmap(string name);

        DtmWebUiManifest ReadDtmUiManifest(string uiManifestRef);
    }
}
