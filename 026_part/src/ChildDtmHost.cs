/*
 * Adapts an older-generation DTM container to the newer device DTM contract: identity, device type
 * info, process data, address and network data, and active protocols are read from and written to
 * the container's parameter XML. Address and network data changes go through a protocol-specific
 * schema transformer, are saved to the container, and are then announced to local handlers and to
 * the child DTM event dispatcher. A reference count controls lifetime: at zero, process data and
 * the container are released and the dangled callback receives the DTM id. With HART basic/FSK
 * interoperability enabled, protocol ids are swapped between the two HART variants when the
 * requested one is not active.
 */
using Fdt;
using Fdt.Communication;
using Fdt.Datatypes;
using Fdt.Diagnostic;
using Fdt.Dtm;
using Fdt.Dtm.Communication;
using Fdt.Dtm.Device;
using Fdt.Dtm.Hardware;
using Fdt.Dtm.Function;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Enums;
using Fdt.Exceptions;
using Fdt.Transformers;
using Ralronex.Fdt100;
using MelmeNix.Common;
using MelmeNix.DtmInterop;
using MelmeNix.DtmInterop.Utilities;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt2;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using ErrorHandling = MelmeNix.DtmInterop.Utilities.ErrorHandling;

internal sealed partial class ChildDtmHost : EventLogBase
{
    private readonly IFdtTransformerManager transformerManager;
    private readonly IChildDtmEventDispatcher childDtmEventDispatcher;
    /// <summary>
    /// Protocols supported both by the runtime topology for this device and by the transformer
    /// manager; computed once at construction and used to narrow the required protocols in
    /// ActivateSupportedProtocols.
    /// </summary>
    private readonly IReadOnlyCollection<BusProtocol> preferredProtocols;

    /// <summary>
    /// Registers this host among the container's client references; disposed when the reference
    /// count reaches zero.
    /// </summary>
    private readonly ReferenceHolder ownerReference;

    /// <summary>
    /// Invoked with the DTM id when the last reference is released, then cleared.
    /// </summary>
    private Action<Guid> dangledCallback;
    /// <summary>
    /// Created lazily; stays null while creation fails.
    /// </summary>
    private TypeInfo deviceTypeInfo;
    private MelmeNix.Runtime.FdtInterop.Fdt2InteropProcessData processData;
    /// <summary>
    /// Number of outstanding AddReference calls; cleanup runs when ReleaseReference brings it to
    /// exactly zero.
    /// </summary>
    private int references;
    private Guid instanceId;

    private event AddressInfoChangedEventHandler AddressInfoChanged;
    private event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;

    public ChildDtmHost(
        IBaseAspects aspects,
        IDtmContainerFdt1 dtmContainer,
        Guid preferredProtocolId,
        Action<Guid> dangledCallback) : base(aspects)
    {
        transformerManager = IocContainer.Resolve<IFdtTransformerManager>(true);
        childDtmEventDispatcher = IocContainer.Resolve<IChildDtmEventDispatcher>(true);

        Fdt1DtmContainer = dtmContainer;
        // Must run before ActivateSupportedProtocols, which reads preferredProtocols. The
        // container's system tag is passed as the device id for the topology lookup.
        preferredProtocols = GetMatchingProtocols(dtmContainer.SystemTag, preferredProtocolId);
        this.dangledCallback = dangledCallback;
        // The instance id is parsed from the container's DTM id string once, so GetDtmId returns
        // the same value for the host's whole life.
        SetDtmId(GuidConverter.StringToGuid(Fdt1DtmContainer.DtmId));

        ownerReference = new ReferenceHolder(Fdt1DtmContainer.ClientReferences, this, "DeviceDtmInstance");

        // Sets the container's active protocols as part of construction.
        ActivateSupportedProtocols();
    }

    #region IDtmInstance

    /// <summary>
    /// Each AddReference is expected to be balanced by one ReleaseReference.
    /// </summary>
    public void AddReference()
    {
        references++;
    }

    public void ReleaseReference()
    {
        references--;
        // Cleanup happens only on the transition to zero. Process data is disposed first, then the
        // owner reference is disposed and the container dropped, and last the callback is notified
        // and cleared.
        if (references == 0)
        {
            if (processData != null)
            {
                processData.Dispose();
                processData = null;
            }

            if (Fdt1DtmContainer != null)
            {
                ownerReference.Dispose();
                Fdt1DtmContainer = null;
            }

            dangledCallback(GetDtmId());
            dangledCallback = null;
        }
    }

    public Guid GetDtmId()
    {
        return instanceId;
    }

    private void SetDtmId(Guid value)
    {
        instanceId = value;
    }

    public string GetDtmTag()
    {
        return Fdt1DtmContainer.GetDtmTag();
    }

    #endregion

    #region IDtm

    public TypeInfo GetDeviceTypeInfo()
    {
        // Cached after the first successful creation. If reading or transforming the container's
        // type info throws, the error is swallowed, null is returned, and the next call tries
        // again.
        if (deviceTypeInfo == null)
        {
            try
            {
                var deviceTypeInfoXml = ((ITypeInfoProviderFdt1)Fdt1DtmContainer.DtmData.DeviceTypeInfo).XmlDeviceTypeInfo;
                deviceTypeInfo = transformerManager.CreateDeviceTypeInfo(deviceTypeInfoXml);
            }
            catch (Exception)
            {
            }
        }

        return deviceTypeInfo;
    }

    public IProcessData GetProcessData()
    {
        if (processData == null)
        {
            // Process data exists only when the container's DTM object implements IDtmChannel;
            // otherwise null is returned and the check repeats on later calls.
            if (Fdt1DtmContainer.Fdt12XDtmObject is IDtmChannel dtmChannel)
            {
                processData = new MelmeNix.Runtime.FdtInterop.Fdt2InteropProcessData(dtmChannel, GetDtmId(), transformerManager, GetDeviceTypeInfo() as DeviceTypeInfo, Fdt1DtmContainer.DtmId, Fdt1DtmContainer.DtmParameterXml);
            }
        }

        return processData;
    }

    public AddressInfo GetAddressInfo(Guid communicationId)
    {
        // The communication id is used directly as the protocol id for selecting the parameter
        // schema transformer.
        Guid protocolId = communicationId;
        try
        {
            DtmParameterSchemaTransformer transformer = transformerManager.GetDtmParameterSchemaTransformer(protocolId);

            string xml = Fdt1DtmContainer.DtmParameterXml;

            AddressInfo addressInfo = DtmParameterData.CreateFromXml(transformer, xml).AddressInfo;

            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled)
            {
                IReadOnlyCollection<BusProtocol> activeProtocols = Fdt1DtmContainer.ActiveProtocols;
                // The parsed protocol is remapped only when the requested protocol is not active.
                // For example, a request for HART FSK on a DTM whose parameters hold HART basic
                // gets the address reported as HART FSK; the reverse case works the same way.
                if (activeProtocols != null && activeProtocols.All(p => p.ProtocolId != protocolId))
                {
                    if (HartOperations.IsHartFsk(protocolId) && HartOperations.IsHartBasic(addressInfo.ProtocolId))
                    {
                        addressInfo.ProtocolId = HartOperations.HartFsk;
                    }
                    else if (HartOperations.IsHartBasic(protocolId) && HartOperations.IsHartFsk(addressInfo.ProtocolId))
                    {
                        addressInfo.ProtocolId = HartOperations.HartBasic;
                    }
                }
            }

            return addressInfo;
        }
        catch (Exception ex)
        {
            // Any failure, including transformer lookup or XML parsing, is rethrown as
            // FdtOperationFailedException with the original as inner exception.
            throw new FdtOperationFailedException("GetAddressInfo failed due an exception.", ex);
        }
    }

    public void SetAddressInfo(AddressInfo value)
    {
        if (value == null)
        {
            throw new ArgumentNullException("AddressInfo can not be null.");
        }

        // Null device addresses means nothing to change: no XML is written, nothing is saved and
        // no event is raised.
        if (value.DeviceAddresses == null)
        {
            return;
        }

        try
        {
            // The incoming protocol id is captured before remapping, so the change event reports
            // the caller's protocol even when the stored address uses the other HART variant.
            Guid communicationId = value.ProtocolId;
            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled)
            {
                IReadOnlyCollection<BusProtocol> activeProtocols = Fdt1DtmContainer.ActiveProtocols;
                // If the value's protocol is not active but the other HART variant is, the value's
                // ProtocolId is rewritten in place to the active variant, so the caller's object
                // is modified.
                if (activeProtocols != null && activeProtocols.All(p => p.ProtocolId != value.ProtocolId))
                {
                    if (HartOperations.IsHartFsk(value.ProtocolId) && activeProtocols.Any(HartOperations.IsHartBasic))
                    {
                        value.ProtocolId = HartOperations.HartBasic;
                    }
                    else if (HartOperations.IsHartBasic(value.ProtocolId) && activeProtocols.Any(HartOperations.IsHartFsk))
                    {
                        value.ProtocolId = HartOperations.HartFsk;
                    }
                }
            }

            Guid protocolId = value.ProtocolId;
            DtmParameterSchemaTransformer transformer = transformerManager.GetDtmParameterSchemaTransformer(protocolId);

            string xml = Fdt1DtmContainer.DtmParameterXml;

            // The address is merged into the current parameter XML, written back and persisted
            // before the event is raised, so listeners see saved data.
            string updatedXml = transformer.ChangeAddress(xml, value, new List<Guid> { protocolId });
            Fdt1DtmContainer.DtmParameterXml = updatedXml;
            Fdt1DtmContainer.SaveDtm();

            FdtList<IdReference> deviceAddressRefs = new FdtList<IdReference>();
            // Each device address id is formatted with invariant culture into an IdReference for
            // the event payload.
            foreach (DeviceAddress deviceAddress in value.DeviceAddresses)
            {
                IdReference deviceAddressRef = new IdReference(deviceAddress.Id.ToString(CultureInfo.InvariantCulture));
                deviceAddressRefs.Add(deviceAddressRef);
            }

            RaiseAddressInfoChangedEvent(GetDtmId(), communicationId, deviceAddressRefs);
        }
        catch(Exception ex)
        {
            throw new FdtOperationFailedException("SetAddressInfo failed due an exception.", ex);
        }
    }

    public NetworkDataInfo GetNetworkDataInfo(Guid communicationId)
    {
        Guid protocolId = communicationId;
        try
        {
            DtmParameterSchemaTransformer transformer = transformerManager.GetDtmParameterSchemaTransformer(protocolId);

            string xml = Fdt1DtmContainer.DtmParameterXml;

            return DtmParameterData.CreateFromXml(transformer, xml).NetworkDataInfo;
        }
        catch (Exception ex)
        {
            throw new FdtOperationFailedException("GetNetworkDataInfo failed due an exception.", ex);
        }
    }

    public void SetNetworkData(NetworkData networkData)
    {
        if (networkData == null)
        {
            throw new ArgumentNullException("'networkData' can not be NULL.");
        }

        try
        {
            // The first active protocol selects the transformer and is reported in the event,
            // while all active protocol ids are passed to the XML update. An empty active list
            // makes the indexing throw, and the catch below wraps that exception.
            List<Guid> protocolIds = Fdt1DtmContainer.ActiveProtocols.Select(p => p.ProtocolId).ToList();
            Guid protocolId = protocolIds[0];
            DtmParameterSchemaTransformer transformer = transformerManager.GetDtmParameterSchemaTransformer(protocolId);

            string xml = Fdt1DtmContainer.DtmParameterXml;

            NetworkDataInfo networkDataInfo = DtmParameterData.CreateFromXml(transformer, xml).NetworkDataInfo;
            // A false result from ReplaceNetworkData stops the method before any XML is written or
            // saved; the resulting exception is also wrapped by the catch below.
            if (!NetworkDataIterop.ReplaceNetworkData(networkDataInfo, networkData))
            {
                throw new FdtOperationFailedException(string.Format(CultureInfo.InvariantCulture, @"Failed to set network data '{0}'.", networkData.Id));
            }

            string updatedXml = transformer.ChangeNetworkDataInfo(xml, networkDataInfo, protocolIds);
            Fdt1DtmContainer.DtmParameterXml = updatedXml;
            Fdt1DtmContainer.SaveDtm();

            RaiseNetworkDataChangedEvent(GetDtmId(), protocolId, new FdtList<IdReference> { new IdReference(networkData.Id.ToString(CultureInfo.InvariantCulture)) });
        }
        catch (Exception ex)
        {
            throw new FdtOperationFailedException("SetAddressInfo failed due an exception.", ex);
        }
    }

    public void SetActiveProtocols(IReadOnlyCollection<BusProtocol> value)
    {
        if (BaseAspects.HartBasicAndFskInteroperabilityEnabled)
        {
            IReadOnlyCollection<BusProtocol> requiredProtocols = Fdt1DtmContainer.DtmDeviceTypeInfo?.RequiredProtocols;
            // Remapping applies only when none of the requested protocols is required by the
            // device type. For example, required {HART basic} with requested {HART FSK} activates
            // the required HART basic entries instead of the request.
            if (requiredProtocols != null && !requiredProtocols.Intersect(value).Any())
            {
                if (requiredProtocols.Any(HartOperations.IsHartBasic) && value.Any(HartOperations.IsHartFsk))
                {
                    Fdt1DtmContainer.ActiveProtocols = requiredProtocols.Where(HartOperations.IsHartBasic).ToList();
                    return;
                }

                if (requiredProtocols.Any(HartOperations.IsHartFsk) && value.Any(HartOperations.IsHartBasic))
                {
                    Fdt1DtmContainer.ActiveProtocols = requiredProtocols.Where(HartOperations.IsHartFsk).ToList();
                    return;
                }
            }
        }

        // In every other case the requested protocols are stored unchanged.
        Fdt1DtmContainer.ActiveProtocols = value;
    }

    public IReadOnlyCollection<BusProtocol> GetActiveProtocols()
    {
        return Fdt1DtmContainer.ActiveProtocols;
    }

    public void AddAddressInfoChangedHandler(AddressInfoChangedEventHandler value)
    {
        AddressInfoChanged += value;
    }

    public void RemoveAddressInfoChangedHandler(AddressInfoChangedEventHandler value)
    {
        AddressInfoChanged -= value;
    }

    private void RaiseAddressInfoChangedEvent(Guid instanceId, Guid communicationId, FdtList<IdReference> deviceAddressRefs)
    {
        // Local handlers run synchronously first; the same change is then queued on the dispatcher
        // with the ids converted to strings.
        AddressInfoChanged?.Invoke(instanceId, communicationId, deviceAddressRefs);

        childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments
        (
            ChildDtmEventTypes.AddressInfoChanged,
            instanceId,
            Fdt2DatatypeHelper.ToStringArray(deviceAddressRefs),
            communicationId
        ));
    }

    public void AddNetworkDataInfoChangedHandler(NetworkDataInfoChangedEventHandler value)
    {
        NetworkDataInfoChanged += value;
    }

    public void RemoveNetworkDataInfoChangedHandler(NetworkDataInfoChangedEventHandler value)
    {
        NetworkDataInfoChanged -= value;
    }

    private void RaiseNetworkDataChangedEvent(Guid instanceId, Guid communicationId, FdtList<IdReference> networkDataRefs)
    {
        NetworkDataInfoChanged?.Invoke(instanceId, communicationId, networkDataRefs);

        childDtmEventDispatcher.AddChildDtmEventJob(new ChildDtmEventArguments
        (
            ChildDtmEventTypes.NetworkDataInfoChanged,
            instanceId,
            Fdt2DatatypeHelper.ToStringArray(networkDataRefs),
            communicationId
        ));
    }

    #endregion

    #region Privates

    private void ThrowIfNoLongerValid()
    {
        if (Fdt1DtmContainer == null)
        {
            throw new FdtInvalidStateException();
        }
    }

    private void ActivateSupportedProtocols()
    {
        // Candidates are the device type's required protocols filtered by the preferred protocols,
        // then by what the transformer manager supports.
        IReadOnlyCollection<BusProtocol> protocols = Fdt2DatatypeHelper.GetMatches(Fdt2DatatypeHelper.GetMatches(Fdt1DtmContainer.DtmData.DeviceTypeInfo.RequiredProtocols, preferredProtocols), transformerManager.SupportedProtocols);

        var processProtocols = new List<BusProtocol>();
        // Keeps the first candidate plus any later ones handled by the same transformer, so all
        // active protocols share one transformer. For example, from [A, B, C] where only C shares
        // A's transformer, the result is [A, C].
        foreach (BusProtocol protocol in protocols)
        {
            if (processProtocols.Count == 0 || transformerManager.IsSameTransformer(processProtocols[0].ProtocolId, protocol.ProtocolId))
            {
                processProtocols.Add(protocol);
            }
        }

        Fdt1DtmContainer.ActiveProtocols = processProtocols;
    }

    public IReadOnlyCollection<BusProtocol> GetMatchingProtocols(Guid deviceId, Guid preferredProtocol)
    {
        // The runtime topology supplies protocols matching the device and preferred protocol; only
        // those the transformer manager supports are returned.
        IDtmRuntimeTopology rt = IocContainer.Resolve<IDtmRuntimeProject>(true).RuntimeTopology;
        IReadOnlyCollection<BusProtocol> supportedProtocols = rt.GetMatchingProtocols(deviceId, preferredProtocol);
        return Fdt2DatatypeHelper.GetMatches(supportedProtocols, transformerManager.SupportedProtocols);
    }

    #endregion
}
