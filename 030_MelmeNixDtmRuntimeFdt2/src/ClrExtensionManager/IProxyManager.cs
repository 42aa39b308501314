using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using Fdt.ClrExtension;
using Fdt.Core;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    /// <summary>
    /// Provides methods used by the <see cref="ObjectLoaderBase"/> class to communicate with the <see cref="ChildProcessManager"/>
    /// and configure assemblies in child AppDomains.
    /// </summary>
    internal interface IProxyManager : IDisposable
    {
        /// <summary>
        /// Initializes proxies in all managed extension AppDomains using provided information
        /// </summary>
        /// <param name="childProcessManager">source of AppDomain instances</param>
        /// <param name="manifests">Collection of Extension manifests used to register extensions in
        /// managed extension app domain </param>
        void InitializeProxies(IChildProcessManager childProcessManager, IEnumerable<ClrExtensionManifest> manifests);

        /// <summary>
        /// Returns the <see cref="IObjectLoader"/> that corresponds to the child AppDomain or process for the given
        /// <see cref="DtmObjectLoadingInfo"/>.
        /// </summary>
        /// <param name="loadingInfo">The information that describes an .Net component.</param>
        /// <param name="fCreateObjectLoaderIfDotObjectFile">get the object loader no matter weather it is a .Net DTM (in DtmRuntime folder). </param>
        /// <param name="fCreateLogger">Create a logger. Used by the runtime for loading the Logger DTM</param>
        /// <param name="stringBuilder">If not null: don't show any UI, and create version mismatch message into the string builder. </param>
        /// <returns>
        /// The object loader that corresponds to the child AppDomain or process for the given <see cref="DtmObjectLoadingInfo"/>.
        /// Returns <c>null</c> if the component is a native component or if there are no extensions for that type of loader.
        /// </returns>
        IObjectLoader GetObjectLoader(
            DtmObjectLoadingInfo loadingInfo,
            Boolean fCreateObjectLoaderIfDotObjectFile,
            Boolean fCreateLogger,
            StringBuilder stringBuilder);

        /// <summary>
        /// Sets the <see cref="CultureInfo.CurrentCulture"/> in the child process manager
        /// </summary>
        /// <param name="culture"></param>
        void ChangeCulture(CultureInfo culture);
    }
}
