// Stand-in FDT 2 DTM: the instance data of the stand-in device DTM, kept in the frame's data set.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Fdt;
using Fdt.Frame.Storage;

namespace SimDtmFdt2
{
    /// <summary>
    /// The DTM's copy of the device parameters (id, value) and its bus address, kept in the
    /// frame's data set as the data subsets "Parameters" (UTF-8 lines "id=value") and "Address".
    /// Each change is written in a transaction of the data set.
    /// </summary>
    public sealed class SimDtmData
    {
        public const string ParametersKey = "Parameters";
        public const string AddressKey = "Address";

        private readonly Dictionary<string, string> _values = new Dictionary<string, string>(StringComparer.Ordinal);
        private readonly object _lock = new object();
        private IDataset _dataset;

        /// <summary>Raised with the ids after parameters were set.</summary>
        public event Action<IList<string>> Changed;

        public string Address { get; private set; }

        /// <summary>A new instance: the factory values of the device type and a free bus address, written to the data set.</summary>
        public void InitDefaults(IDataset dataset)
        {
            _dataset = dataset;
            Address = SimBus.FreeAddress();
            var defaults = new SimParameterStore();
            lock (_lock)
            {
                _values.Clear();
                foreach (var id in defaults.Ids)
                {
                    _values[id] = defaults.Get(id);
                }
            }
            Save();
        }

        /// <summary>An existing instance: parameters and address from the data set.</summary>
        public void Load(IDataset dataset)
        {
            _dataset = dataset;
            lock (_lock)
            {
                _values.Clear();
                foreach (var line in ReadSubset(ParametersKey).Split('\n'))
                {
                    var separator = line.IndexOf('=');
                    if (separator > 0)
                    {
                        _values[line.Substring(0, separator)] = line.Substring(separator + 1);
                    }
                }
            }
            Address = ReadSubset(AddressKey);
        }

        /// <summary>Sets the bus address and writes it to the data set.</summary>
        public void SetAddress(string address)
        {
            Address = address;
            Save();
        }

        public IList<string> Ids
        {
            get
            {
                lock (_lock)
                {
                    return _values.Keys.ToList();
                }
            }
        }

        public string Get(string id)
        {
            lock (_lock)
            {
                string value;
                return _values.TryGetValue(id, out value) ? value : null;
            }
        }

        /// <summary>Sets parameters and writes them to the data set.</summary>
        public void SetAll(IDictionary<string, string> values)
        {
            lock (_lock)
            {
                foreach (var pair in values)
                {
                    _values[pair.Key] = pair.Value;
                }
            }
            Save();
            if (Changed != null)
            {
                Changed(values.Keys.ToList());
            }
        }

        public void Set(string id, string value)
        {
            SetAll(new Dictionary<string, string> { { id, value } });
        }

        private void Save()
        {
            string parameters;
            lock (_lock)
            {
                parameters = string.Join("\n", _values.Select(pair => pair.Key + "=" + pair.Value));
            }
            if (_dataset == null)
            {
                return;
            }

            // The frame's data set is changed inside a transaction (the frame locks it).
            var lockResult = _dataset.StartTransaction();
            if (lockResult == LockResult.Failed)
            {
                throw new Fdt.Frame.Storage.FdtLockDatasetException("The data set of the DTM could not be locked.");
            }
            var ownTransaction = lockResult == LockResult.Locked;
            try
            {
                WriteSubset(ParametersKey, parameters);
                WriteSubset(AddressKey, Address);
                if (ownTransaction)
                {
                    _dataset.CommitTransaction();
                }
            }
            finally
            {
                if (ownTransaction)
                {
                    _dataset.CloseTransaction(true);
                }
            }
        }

        private void WriteSubset(string key, string text)
        {
            var data = Encoding.UTF8.GetBytes(text ?? string.Empty);
            IDataSubset subset;
            if (_dataset.InstanceData.TryGetValue(key, out subset))
            {
                subset.WriteData(data);
            }
            else
            {
                _dataset.InstanceData.Add(key, data, "SimDtmFdt2 " + key);
            }
        }

        private string ReadSubset(string key)
        {
            IDataSubset subset;
            if (_dataset == null || _dataset.InstanceData == null || !_dataset.InstanceData.TryGetValue(key, out subset))
            {
                return string.Empty;
            }
            return Encoding.UTF8.GetString(subset.ReadData() ?? new byte[0]);
        }
    }
}
