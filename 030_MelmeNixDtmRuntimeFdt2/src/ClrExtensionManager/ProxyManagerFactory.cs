/*
 * Creates the proxy manager that suits a DTM threading model. SingleThreadedApartment and Both
 * share one SharedProxyManager design; Free and MultipleThreadedApartment use PoolProxyManager.
 * The two pool cases differ only in the function each one passes to compute an identifier from a
 * loading info.
 */
using System;
using System.Globalization;
using Fdt.ClrExtension;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager
{
    internal static class ProxyManagerFactory
    {
        internal static IProxyManager CreateProxyManager(IBaseAspects baseAspects, CultureInfo surrogateCulture, Version dtmContainerClrVersion, DTMThreadingModelEnum dtmThreadingModel)
        {
            switch (dtmThreadingModel)
            {
                case DTMThreadingModelEnum.SingleThreadedApartment:
                // Both shares the SharedProxyManager path, but the manager returns its in-process
                // loader only for SingleThreadedApartment, so Both always uses surrogates.
                case DTMThreadingModelEnum.Both:
                    {
                        return new SharedProxyManager(baseAspects, surrogateCulture, dtmContainerClrVersion, dtmThreadingModel);
                    }
                case DTMThreadingModelEnum.Free:
                    {
                        Func<DtmObjectLoadingInfo, string> identifier = PoolProxyManager.GeDtmObjectIdentifier;
                        return new PoolProxyManager(baseAspects, surrogateCulture, identifier);
                    }
                case DTMThreadingModelEnum.MultipleThreadedApartment:
                    {
                        Func<DtmObjectLoadingInfo, string> identifier = PoolProxyManager.GetDtmTypeIdentifier;
                        return new PoolProxyManager(baseAspects, surrogateCulture, identifier);
                    }
                // Any other enum value, including an undefined numeric one, raises
                // NotSupportedException with the value in the message.
                default:
                    {
                        var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.ClrErxtensionManagerDtmThreadingModelNotSupported, dtmThreadingModel);
                        throw new NotSupportedException(message);
                    }
            }
        }
    }
}
