// Stand-in FDT 2 DTM: the simulated bus the devices of the stand-in DTMs sit on.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace SimDtmFdt2
{
    /// <summary>
    /// The simulated bus of this process: the simulated devices by bus address. A device DTM puts
    /// its device on the bus at its address; the bus master's channel reaches it there.
    /// </summary>
    public static class SimBus
    {
        private static readonly Dictionary<string, SimDevice> Devices = new Dictionary<string, SimDevice>(StringComparer.Ordinal);

        /// <summary>Puts the device on the bus at the given address (a device already there leaves the bus).</summary>
        public static void Attach(string address, SimDevice device)
        {
            lock (Devices)
            {
                Devices[address] = device;
            }
        }

        /// <summary>Takes the device off the bus if it is at the given address.</summary>
        public static void Detach(string address, SimDevice device)
        {
            lock (Devices)
            {
                SimDevice attached;
                if (address != null && Devices.TryGetValue(address, out attached) && attached == device)
                {
                    Devices.Remove(address);
                }
            }
        }

        /// <summary>The device at the address, or null.</summary>
        public static SimDevice Find(string address)
        {
            lock (Devices)
            {
                SimDevice device;
                return address != null && Devices.TryGetValue(address, out device) ? device : null;
            }
        }

        /// <summary>The lowest address from 1 on that no device has.</summary>
        public static string FreeAddress()
        {
            lock (Devices)
            {
                int address = 1;
                while (Devices.ContainsKey(address.ToString(CultureInfo.InvariantCulture)))
                {
                    address++;
                }
                return address.ToString(CultureInfo.InvariantCulture);
            }
        }
    }
}
