using System;
using System.Text;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Bus address of an FDT 1.2 Modbus TCP DTM: besides the bus information XML it keeps the IP address, the port
    /// and the slave (unit) address separately. The address text is "ip[:port][/slave]".
    /// </summary>
    [Serializable]
    public class ModbusTcpBusAddress : BusAddress
    {
        public ModbusTcpBusAddress(string busInformationXml, string tcpAddress, string tcpPort, string slaveAddress)
            : base(busInformationXml, Format(tcpAddress, tcpPort, slaveAddress))
        {
            TcpAddress = tcpAddress;
            TcpPort = tcpPort;
            SlaveAddress = slaveAddress;
        }

        public string TcpAddress { get; private set; }

        public string TcpPort { get; private set; }

        public string SlaveAddress { get; private set; }

        private static string Format(string tcpAddress, string tcpPort, string slaveAddress)
        {
            var text = new StringBuilder(tcpAddress ?? string.Empty);
            if (!string.IsNullOrEmpty(tcpPort))
            {
                text.Append(':').Append(tcpPort);
            }

            if (!string.IsNullOrEmpty(slaveAddress))
            {
                text.Append('/').Append(slaveAddress);
            }

            return text.ToString();
        }
    }
}
