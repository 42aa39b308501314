// Stand-in FDT 2 DTM: the parameter store of the simulated device.
using System.Collections.Generic;
using Fdt;

namespace SimDtmFdt2
{
    /// <summary>
    /// The parameters of the simulated device, by id. Unknown ids are refused as the FDT error
    /// "invalid reference".
    /// </summary>
    public sealed class SimParameterStore
    {
        private readonly Dictionary<string, string> _values = new Dictionary<string, string>();
        private readonly object _lock = new object();

        public SimParameterStore()
        {
            _values.Add("Tag", "SIM-PT-100");
            _values.Add("Unit", "bar");
            _values.Add("LowerRange", "0");
            _values.Add("UpperRange", "10");
            _values.Add("PV", "4.2");
        }

        public IList<string> Ids
        {
            get
            {
                lock (_lock)
                {
                    return new List<string>(_values.Keys);
                }
            }
        }

        public string Get(string id)
        {
            lock (_lock)
            {
                string value;
                if (id == null || !_values.TryGetValue(id, out value))
                {
                    throw new FdtInvalidReferenceException("Unknown parameter '" + id + "'.");
                }
                return value;
            }
        }

        /// <summary>
        /// Returns true when the value changed.
        /// </summary>
        public bool Set(string id, string value)
        {
            lock (_lock)
            {
                var old = Get(id);
                _values[id] = value;
                return old != value;
            }
        }
    }
}
