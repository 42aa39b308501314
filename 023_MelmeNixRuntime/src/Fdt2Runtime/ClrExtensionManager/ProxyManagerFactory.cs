/*
 * Picks the proxy manager implementation for the configured DTM threading model. Both shared
 * models share one type that also receives the local CLR version and the model, while the two pool
 * models share another type and differ only in the identifier function passed in. Any other value
 * throws NotSupportedException.
 */
using System;
using System.Globalization;
using Fdt.ClrExtension;
using MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager.Internal;

namespace MelmeNix.Runtime.Fdt2Runtime.ClrExtensionManager
{
    internal static class ProxyManagerFactory
    {
        internal static IProxyManager CreateProxyManager(BaseAspects baseAspects, CultureInfo currentCulture, Version localClrVersion, DTMThreadingModelEnum dtmThreadingModel)
        {
            switch (dtmThreadingModel)
            {
                case DTMThreadingModelEnum.sharedThread:
                case DTMThreadingModelEnum.sharedProcess:
                    return new SharedProxyManager(baseAspects, currentCulture, localClrVersion, dtmThreadingModel);

                case DTMThreadingModelEnum.dtmProcessPool:
                    // Pool keyed by the identifier from GeDtmObjectIdentifier, whereas
                    // processPerDtmType below uses GetDtmTypeIdentifier.
                    return new PoolProxyManager(baseAspects, currentCulture, PoolProxyManager.GeDtmObjectIdentifier);

                case DTMThreadingModelEnum.processPerDtmType:
                    return new PoolProxyManager(baseAspects, currentCulture, PoolProxyManager.GetDtmTypeIdentifier);

                default:
                    throw new NotSupportedException(string.Format(CultureInfo.InvariantCulture, "The threading model {0} is not supported yet.", dtmThreadingModel));
            }
        }
    }
}
