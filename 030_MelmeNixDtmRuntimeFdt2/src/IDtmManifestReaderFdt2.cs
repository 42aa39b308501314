using System;
using System.Drawing;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Reads the manifest of one installed FDT 2 DTM and, through its info builder, the DTM's catalogue information.
    /// </summary>
    public interface IDtmManifestReaderFdt2 : IDisposable
    {
        event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated;

        DtmManifest GetDtmManifest();

        IDtmInfoBuilder GetDtmInfoBuilder();

        FdtList<TypeInfo> GetSupportedTypes();

        FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid protocolId, BusCategory busCategory);

        Icon GetFdtIcon(string uri);

        Bitmap GetFdtBitmap(string uri);

        DtmUiManifest ReadDtmUiManifest(string uri);
    }
}
