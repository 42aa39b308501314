/*
 * Presents FDT 1.2 DTM containers and FDT 1.2 communication channel containers to the FDT 2
 * runtime as FDT 2 proxies. Initialize must run first, because each Adapt and GetTypeInfo reads
 * the stored aspects. Each DTM id shares one ChildDtmHost across callers, and each caller gets its
 * own DtmProxyAdapter. A host leaves the map through the OnHostDangled callback it is handed.
 * Channel adaptation builds a fresh CommChannelProxy on every call.
 */
using System;
using System.Collections.Generic;
using MelmeNix.DtmRuntime;
using MelmeNix.DtmRuntime.Fdt2;
using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.Runtime;

/// <summary>
/// The FDT2-from-1 interop as the FDT 2 runtime loads it (by name): FDT 1.2 DTMs (one <see cref="ChildDtmHost"/> per DTM
/// behind a <see cref="DtmProxyAdapter"/> per caller) and the channels of FDT 1.2 communication DTMs
/// (<see cref="CommChannelProxy"/>) in their FDT 2 form.
/// </summary>
public class DtmInteropFactoryFdt2From1 : IDtmInteropFactory, IDtmInteropFactoryFdt2
{
    /// <summary>
    /// Every access locks this dictionary, since Adapt and OnHostDangled may run at the same time.
    /// </summary>
    private readonly Dictionary<Guid, ChildDtmHost> hosts = new Dictionary<Guid, ChildDtmHost>();
    private IBaseAspects aspects;

    int IDtmInteropFactory.SourceFdtVersion => 1;

    public void Initialize(IBaseAspects baseAspects)
    {
        aspects = baseAspects;
    }

    /// <summary>An FDT 1.2 DTM's data has no FDT 2 dataset format: a replacement between the two is refused.</summary>
    public bool ValidateReplaceOnDatasetFormat(ITypeInfoProvider oldType, ITypeInfoProvider newType, out string errorMessage)
    {
        errorMessage = "The dataset of an FDT 1.2 DTM cannot be taken over by a DTM of another FDT version.";
        // Always false, whatever the two types are.
        return false;
    }

    Fdt.Frame.IDtmProxy IDtmInteropFactoryFdt2.Adapt(IEventDispatcherFdt2 fdt2EventDispatcher, IDtmContainer dtmContainer, Guid ownerDtmSystemTag)
    {
        if (!(dtmContainer is IDtmContainerFdt1 dtmContainerFdt1))
        {
            throw new InvalidOperationException("DtmContainer is not an FDT 1.2 container");
        }

        Guid dtmId = GuidConverter.StringToGuid(dtmContainerFdt1.DtmId);
        ChildDtmHost host;
        // Lookup and insert share one lock, so two callers adapting the same DTM cannot create two
        // hosts.
        lock (hosts)
        {
            if (!hosts.TryGetValue(dtmId, out host))
            {
                host = new ChildDtmHost(aspects, dtmContainerFdt1, ownerDtmSystemTag, OnHostDangled);
                hosts.Add(dtmId, host);
            }
        }

        // A new adapter on every call, even when the host is reused.
        return new DtmProxyAdapter(host);
    }

    Fdt.Frame.ICommunicationChannelProxy IDtmInteropFactoryFdt2.Adapt(ICommChannelContainer commChannelContainer, Guid ownerDtmSystemTag)
    {
        if (commChannelContainer == null)
        {
            throw new ArgumentNullException(nameof(commChannelContainer));
        }

        if (!(commChannelContainer is ICommChannelContainerFdt1 commChannelContainerFdt1))
        {
            throw new InvalidOperationException("NetworkObjectContainer is not an FDT 1.2 container");
        }

        return new CommChannelProxy(aspects, commChannelContainerFdt1);
    }

    Fdt.Dtm.TypeInfo IDtmInteropFactoryFdt2.GetTypeInfo(IDtmContainer container)
    {
        // A null container and non-FDT 1.2 type info both end in the exception below.
        var typeInfo = container?.DtmData.DeviceTypeInfo as ITypeInfoProviderFdt1;
        if (typeInfo == null)
        {
            throw new InvalidOperationException("DtmContainer is not an FDT 1.2 container");
        }

        return aspects.IocContainer.Resolve<IFdtTransformerManager>(true).CreateDeviceTypeInfo(typeInfo.XmlDeviceTypeInfo);
    }

    private void OnHostDangled(Guid dtmId)
    {
        lock (hosts)
        {
            // The next Adapt for this id then creates a new host. Removing an absent id does
            // nothing.
            hosts.Remove(dtmId);
        }
    }
}
