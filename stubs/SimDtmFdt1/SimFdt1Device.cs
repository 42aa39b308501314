// Stand-in FDT 1.2 DTMs: the simulated field device (a temperature transmitter) on the bus SimBus1.
using System;
using System.Collections.Generic;

namespace SimDtmFdt1
{
    /// <summary>
    /// The simulated device with its parameters. It answers text telegrams: "READ id" gives the value, "WRITE id=value"
    /// stores it and gives "OK"; an unknown parameter or telegram gives "ERROR".
    /// </summary>
    public sealed class SimFdt1Device
    {
        private readonly Dictionary<string, string> values = new Dictionary<string, string>
        {
            { "Tag", "SIM-TT-100" },
            { "Unit", "degC" },
            { "LowerRange", "0" },
            { "UpperRange", "150" },
            { "Damping", "1" }
        };

        public IList<string> Ids
        {
            get { lock (values) { return new List<string>(values.Keys); } }
        }

        public string Read(string id)
        {
            lock (values)
            {
                string value;
                return id != null && values.TryGetValue(id, out value) ? value : null;
            }
        }

        public bool Write(string id, string value)
        {
            lock (values)
            {
                if (id == null || !values.ContainsKey(id))
                {
                    return false;
                }
                values[id] = value;
                return true;
            }
        }

        public string Execute(string telegram)
        {
            if (telegram.StartsWith("READ ", StringComparison.Ordinal))
            {
                return Read(telegram.Substring(5)) ?? "ERROR";
            }
            int separator = telegram.IndexOf('=');
            if (telegram.StartsWith("WRITE ", StringComparison.Ordinal) && separator > 6)
            {
                return Write(telegram.Substring(6, separator - 6), telegram.Substring(separator + 1)) ? "OK" : "ERROR";
            }
            return "ERROR";
        }
    }
}
