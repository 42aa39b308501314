using Fdt.Deployment;
using Fdt.ClrExtension;
using Fdt.Dtm;
using Fdt;
using System;
using System.Drawing;

// PRQA S 1411 FILE #2 # This file contains interfaces that are unfortunately polluted by "User interface elements" that are not needed here
namespace MelmeNix.Runtime.Fdt2Runtime.Registration 
{
    internal interface IDtmManifestReader : IDisposable
    {
        /// <summary>
        /// Reads the main plug-in manifest.
        /// </summary>
        DtmManifest GetDtmManifest();
        IDtmInfoBuilder GetDtmInfoBuilder();
        FdtList<Fdt.Dtm.TypeInfo> GetSupportedTypes();
        /// <summary>
        /// Device identification for the given type and bus.
        /// </summary>
        FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid guid, BusCategory busCategory);
        Icon GetFdtIcon(String id);
        Bitmap GetFdtBitmap(String id);
        /// <summary>
        /// Reads a UI manifest from the given path.
        /// </summary>
        DtmUiManifest ReadDtmUiManifest(String path);
    }
}
