// Stand-in FDT 1.2 DTMs: the simulated bus "SimBus1" and its FDT 1.2 communication XML (a protocol of their own, and
// the FDT 2 stand-ins' SimBus, whose text telegrams it carries as well).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml.Linq;

namespace SimDtmFdt1
{
    /// <summary>
    /// The simulated bus: one device per bus address, created when a connect first names the address; on SimBus the
    /// devices that the FDT 2 stand-in DTMs put on their bus (stubs/SimDtmFdt2's SimBus) at their addresses. Its
    /// communication XML (namespace <see cref="Namespace"/>): ConnectRequest busAddress, ConnectResponse
    /// communicationReference, TransactionRequest/-Response communicationReference and data (a text telegram of the
    /// device), DisconnectRequest/-Response communicationReference, CommunicationError description. The bus serves two
    /// protocols: SimBus1, and SimBus of the FDT 2 stand-in DTMs (stubs/SimDtmFdt2, the same text telegrams), so that
    /// FDT 2 DTMs of SimBus run below the FDT 1.2 bus master and the FDT 1.2 device below an FDT 2 bus master of SimBus.
    /// </summary>
    public static class SimBus1
    {
        public static readonly Guid ProtocolId = new Guid("5E1B0501-7A3C-4D2B-9F61-51D0B0500001");
        public static readonly Guid SimBusProtocolId = new Guid("5D3F1A52-7C0B-4A3E-9C57-2E5B1F0A6D21");
        public const string SimBusProtocolName = "SimBus";
        public const string ProtocolName = "SimBus1";
        public const string Namespace = "x-schema:FDTSimBus1CommunicationSchema.xml";

        /// <summary>The protocols of the bus (id, name), SimBus1 first.</summary>
        public static readonly KeyValuePair<Guid, string>[] Protocols =
        {
            new KeyValuePair<Guid, string>(ProtocolId, ProtocolName), new KeyValuePair<Guid, string>(SimBusProtocolId, SimBusProtocolName)
        };

        private static readonly Dictionary<int, SimFdt1Device> devices = new Dictionary<int, SimFdt1Device>();

        /// <summary>The device at a bus address (it is there from the first look).</summary>
        public static SimFdt1Device Device(int busAddress)
        {
            lock (devices)
            {
                SimFdt1Device device;
                if (!devices.TryGetValue(busAddress, out device))
                {
                    devices.Add(busAddress, device = new SimFdt1Device());
                }
                return device;
            }
        }

        /// <summary>
        /// The device at a bus address on one of the bus's protocols, as its answer to a telegram: on SimBus the device of
        /// an FDT 2 stand-in DTM there (null: none there), on SimBus1 the bus's own device there.
        /// </summary>
        public static Func<string, string> Device(Guid protocolId, int busAddress)
        {
            return protocolId == SimBusProtocolId ? SimBusDevice(busAddress) : Device(busAddress).Execute;
        }

        private static Func<string, string> SimBusDevice(int busAddress)
        {
            var device = SimDtmFdt2.SimBus.Find(busAddress.ToString(CultureInfo.InvariantCulture));
            return device == null ? null : new Func<string, string>(telegram => Encoding.UTF8.GetString(device.Execute(Encoding.UTF8.GetBytes(telegram))));
        }

        /// <summary>An FDT element of the protocol: the named element with the given attributes.</summary>
        public static string Xml(string element, params object[] nameValuePairs)
        {
            var xml = new XElement(XName.Get(element, Namespace));
            for (int i = 0; i + 1 < nameValuePairs.Length; i += 2)
            {
                xml.SetAttributeValue((string)nameValuePairs[i], nameValuePairs[i + 1]);
            }
            return new XElement(XName.Get("FDT", Namespace), xml).ToString(SaveOptions.DisableFormatting);
        }

        /// <summary>The attribute of the FDT document's first element (null: not there).</summary>
        public static string Attribute(string xml, string name)
        {
            foreach (var element in XElement.Parse(xml).Elements())
            {
                return (string)element.Attribute(name);
            }
            return null;
        }

        /// <summary>The name of the FDT document's first element.</summary>
        public static string Element(string xml)
        {
            foreach (var element in XElement.Parse(xml).Elements())
            {
                return element.Name.LocalName;
            }
            return null;
        }
    }
}
