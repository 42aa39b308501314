// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Collections.Generic;
using System.Linq;

namespace SimDtmFdt3
{
    /// <summary>
    /// The simulated device at an address of the simulated bus: its parameters (name, value). All devices of this
    /// process are in <see cref="GetDevice"/>; a device is made with the factory parameters on first use.
    /// </summary>
    public sealed class SimDevice
    {
        private static readonly Dictionary<string, SimDevice> Devices = new Dictionary<string, SimDevice>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, string> parameters;
        private readonly object sync = new object();

        private SimDevice(string address)
        {
            Address = address;
            parameters = FactoryParameters.ToDictionary(p => p.Key, p => p.Value, StringComparer.Ordinal);
        }

        /// <summary>The parameters a new device has.</summary>
        public static IReadOnlyDictionary<string, string> FactoryParameters { get; } = new Dictionary<string, string>
        {
            { "Tag", "PT-0001" },
            { "Unit", "bar" },
            { "RangeLow", "0" },
            { "RangeHigh", "10" },
            { "Damping", "0.5" },
        };

        public string Address { get; }

        /// <summary>How many times the device was read/written (to see the traffic).</summary>
        public int ReadCount { get; private set; }

        public int WriteCount { get; private set; }

        public static SimDevice GetDevice(string address)
        {
            lock (Devices)
            {
                if (!Devices.TryGetValue(address ?? SimDtmFdt3Ids.DefaultAddress, out SimDevice device))
                {
                    device = new SimDevice(address ?? SimDtmFdt3Ids.DefaultAddress);
                    Devices.Add(device.Address, device);
                }

                return device;
            }
        }

        /// <summary>The devices of the simulated bus so far (at least the one at the default address).</summary>
        public static IReadOnlyList<SimDevice> All
        {
            get
            {
                GetDevice(SimDtmFdt3Ids.DefaultAddress);
                lock (Devices)
                {
                    return Devices.Values.ToList();
                }
            }
        }

        /// <summary>Forgets all simulated devices (each starts with the factory parameters again).</summary>
        public static void ResetAll()
        {
            lock (Devices)
            {
                Devices.Clear();
            }
        }

        public IDictionary<string, string> ReadAll()
        {
            lock (sync)
            {
                ReadCount++;
                return new Dictionary<string, string>(parameters, StringComparer.Ordinal);
            }
        }

        public void WriteAll(IDictionary<string, string> values)
        {
            lock (sync)
            {
                WriteCount++;
                foreach (var pair in values)
                {
                    parameters[pair.Key] = pair.Value;
                }
            }
        }

        public string this[string name]
        {
            get
            {
                lock (sync)
                {
                    return parameters.TryGetValue(name, out string value) ? value : null;
                }
            }

            set
            {
                lock (sync)
                {
                    parameters[name] = value;
                }
            }
        }

        public override string ToString()
        {
            lock (sync)
            {
                return Address + ": " + string.Join(", ", parameters.Select(p => p.Key + "=" + p.Value));
            }
        }
    }
}
