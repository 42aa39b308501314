/*
 * Chooses the proxy manager for a DTM threading model. Default and Shared get a
 * SharedProxyManager, which also receives the CLR extension version. PerConnection and PerType get
 * a PoolProxyManager that differs only in the identifier function passed in. Any other enum value
 * throws NotSupportedException.
 */
using System;
using System.Globalization;
using Fdt.ClrExtension;
using MelmeNix.DtmRuntime.Common;
using MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager.Internal;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.ClrExtensionManager
{
    internal static class ProxyManagerFactory
    {
        internal static IProxyManager CreateProxyManager(IBaseAspects baseAspects, CultureInfo culture, Version clrExtensionVersion, DTMThreadingModelEnum threadingModel)
        {
            switch (threadingModel)
            {
                // Default falls through to Shared, so an unspecified threading model gets the
                // shared manager.
                case DTMThreadingModelEnum.Default:
                    // fall trough
                case DTMThreadingModelEnum.Shared:
                    return new SharedProxyManager(baseAspects, culture, clrExtensionVersion, threadingModel);
                case DTMThreadingModelEnum.PerConnection:
                    return new PoolProxyManager(baseAspects, culture, PoolProxyManager.GeDtmObjectIdentifier);
                case DTMThreadingModelEnum.PerType:
                    return new PoolProxyManager(baseAspects, culture, PoolProxyManager.GetDtmTypeIdentifier);
                default:
                    throw new NotSupportedException(string.Format(CultureInfo.InvariantCulture, MelmeNix.DtmRuntime.Fdt3.Resources.ProxyManagerFactory.ProxyManagerFactory001, threadingModel));
            }
        }
    }
}
