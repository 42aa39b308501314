// Stand-in for the FDT 2 common components (Fdt.Transformers): the protocol transformer between a DTM's FDT 1.2
// parameter document and its FDT 2 data types. The stand-in knows no protocol: it writes the data types as data
// contract XML (TransformerXml) and reads them back from such a document.
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt.Dtm;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;

namespace Fdt.Transformers
{
    public class DtmParameterSchemaTransformer
    {
        private const string Root = "DtmParameters";

        public DtmParameterSchemaTransformer(params Guid[] protocolIds)
        {
            ProtocolId = protocolIds ?? new Guid[0];
        }

        /// <summary>The protocols this transformer serves.</summary>
        public Guid[] ProtocolId { get; private set; }

        public virtual string CreateParameterXml(DeviceTypeInfo deviceTypeInfo, ModificationInDtm modificationInDtm, ModificationInDevice? modificationInDevice = null,
            ProcessDataInfo processDataInfo = null, CommunicationChannelInfo channelInfo = null, NetworkDataInfo networkDataInfo = null,
            AddressInfo addressInfo = null, string guiLabel = null, List<Guid> activeProtocolIds = null)
        {
            var state = new ParameterState
            {
                GuiLabel = guiLabel ?? string.Empty,
                ModificationInDtm = modificationInDtm,
                ModificationInDevice = modificationInDevice,
                ActiveProtocols = activeProtocolIds ?? new List<Guid>()
            };
            return TransformerXml.Write(Root, state, deviceTypeInfo, processDataInfo, channelInfo, networkDataInfo, addressInfo);
        }

        public virtual void CreateDatatypesFromParameterXml(string parameterXml, out DeviceTypeInfo deviceTypeInfo, out bool storageTransient,
            out ModificationInDtm modificationInDtm, out ModificationInDevice? modificationInDevice, ref NetworkDataInfo networkDataInfo,
            ref AddressInfo addressInfo, out List<Guid> activeProtocols)
        {
            ParameterState state = TransformerXml.Read<ParameterState>(parameterXml) ?? new ParameterState();
            deviceTypeInfo = TransformerXml.Read<DeviceTypeInfo>(parameterXml);
            storageTransient = false;
            modificationInDtm = state.ModificationInDtm;
            modificationInDevice = state.ModificationInDevice;
            networkDataInfo = TransformerXml.Read<NetworkDataInfo>(parameterXml) ?? networkDataInfo;
            addressInfo = TransformerXml.Read<AddressInfo>(parameterXml) ?? addressInfo;
            activeProtocols = state.ActiveProtocols ?? new List<Guid>();
        }

        /// <summary>The parameter document with the given address.</summary>
        public virtual string ChangeAddress(string parameterXml, AddressInfo addressInfo, List<Guid> activeProtocolIds)
        {
            return Change(parameterXml, null, addressInfo, activeProtocolIds);
        }

        /// <summary>The parameter document with the given network data.</summary>
        public virtual string ChangeNetworkDataInfo(string parameterXml, NetworkDataInfo networkDataInfo, List<Guid> activeProtocolIds)
        {
            return Change(parameterXml, networkDataInfo, null, activeProtocolIds);
        }

        private string Change(string parameterXml, NetworkDataInfo newNetworkData, AddressInfo newAddress, List<Guid> activeProtocolIds)
        {
            ParameterState state = TransformerXml.Read<ParameterState>(parameterXml) ?? new ParameterState();
            return CreateParameterXml(TransformerXml.Read<DeviceTypeInfo>(parameterXml), state.ModificationInDtm, state.ModificationInDevice,
                TransformerXml.Read<ProcessDataInfo>(parameterXml), TransformerXml.Read<CommunicationChannelInfo>(parameterXml),
                newNetworkData ?? TransformerXml.Read<NetworkDataInfo>(parameterXml), newAddress ?? TransformerXml.Read<AddressInfo>(parameterXml),
                state.GuiLabel, activeProtocolIds ?? state.ActiveProtocols);
        }
    }
}
