using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Fdt.ClrExtension;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager
{
    /// <summary>
    /// Holds the object loaders of the CLR extensions and hands out the one that fits a DTM object.
    /// </summary>
    internal interface IProxyManager : IDisposable
    {
        void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> clrExtensionManifests);

        IObjectLoader GetObjectLoader(DtmObjectLoadingInfo loadingInfo, bool createTemporarySurrogate, bool start, StringBuilder dtmSurrogateCreationMessageBuilder);

        void ChangeCulture(CultureInfo culture);
    }
}
