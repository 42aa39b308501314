// Stand-in for an FDT 3 DTM (the DTM maker's product): the stand-in FDT 3 DTM SimDtmFdt3 - a device on a simulated bus and its communication DTM.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Fdt.Frame.Storage;

namespace SimDtmFdt3
{
    /// <summary>
    /// The DTM's own parameter store (name, value), kept in the frame's data set as the data subset "Parameters"
    /// (UTF-8 lines "name=value"); the device type and the bus address are kept as the data subsets "Type" and "Address".
    /// </summary>
    public sealed class SimParameterStore
    {
        private readonly Dictionary<string, string> values = new Dictionary<string, string>(StringComparer.Ordinal);
        private readonly object sync = new object();
        private IDataset dataset;

        /// <summary>Raised after parameters changed (name list).</summary>
        public event Action<IReadOnlyCollection<string>> Changed;

        public void Attach(IDataset frameDataset)
        {
            dataset = frameDataset;
        }

        /// <summary>New instance: the device type's default parameters, saved to the data set.</summary>
        public void InitDefaults()
        {
            lock (sync)
            {
                values.Clear();
                foreach (var pair in SimDevice.FactoryParameters)
                {
                    values[pair.Key] = pair.Value;
                }
            }

            Save();
        }

        /// <summary>Existing instance: the parameters from the data set.</summary>
        public void Load()
        {
            lock (sync)
            {
                values.Clear();
                if (dataset != null && dataset.InstanceData != null && dataset.InstanceData.TryGetValue(SimDtmFdt3Ids.ParameterSubsetKey, out IDataSubset subset))
                {
                    foreach (var line in Encoding.UTF8.GetString(subset.ReadData() ?? new byte[0]).Split('\n'))
                    {
                        int separator = line.IndexOf('=');
                        if (separator > 0)
                        {
                            values[line.Substring(0, separator)] = line.Substring(separator + 1);
                        }
                    }
                }
            }
        }

        /// <summary>Keeps the DTM's device type id in the data set.</summary>
        public void SaveType(Guid typeId)
        {
            WriteSubset(SimDtmFdt3Ids.TypeSubsetKey, Encoding.UTF8.GetBytes(typeId.ToString("D")));
        }

        /// <summary>The DTM's device type id from the data set (null when it has none).</summary>
        public Guid? LoadType()
        {
            if (dataset != null && dataset.InstanceData != null && dataset.InstanceData.TryGetValue(SimDtmFdt3Ids.TypeSubsetKey, out IDataSubset subset)
                && Guid.TryParse(Encoding.UTF8.GetString(subset.ReadData() ?? new byte[0]), out Guid typeId))
            {
                return typeId;
            }

            return null;
        }

        /// <summary>Keeps the device's address on the simulated bus in the data set.</summary>
        public void SaveAddress(string address)
        {
            WriteSubset(SimDtmFdt3Ids.AddressSubsetKey, Encoding.UTF8.GetBytes(address));
        }

        /// <summary>The device's address from the data set (null when it has none).</summary>
        public string LoadAddress()
        {
            return dataset != null && dataset.InstanceData != null && dataset.InstanceData.TryGetValue(SimDtmFdt3Ids.AddressSubsetKey, out IDataSubset subset)
                ? Encoding.UTF8.GetString(subset.ReadData() ?? new byte[0]) : null;
        }

        public IDictionary<string, string> GetAll()
        {
            lock (sync)
            {
                return new Dictionary<string, string>(values, StringComparer.Ordinal);
            }
        }

        public string Get(string name)
        {
            lock (sync)
            {
                return values.TryGetValue(name, out string value) ? value : null;
            }
        }

        /// <summary>Sets parameters and saves them to the data set.</summary>
        public void SetAll(IDictionary<string, string> newValues)
        {
            lock (sync)
            {
                foreach (var pair in newValues)
                {
                    values[pair.Key] = pair.Value;
                }
            }

            Save();
            Changed?.Invoke(newValues.Keys.ToList());
        }

        public void Set(string name, string value)
        {
            SetAll(new Dictionary<string, string> { { name, value } });
        }

        private void Save()
        {
            if (dataset == null || dataset.InstanceData == null)
            {
                return;
            }

            byte[] data;
            lock (sync)
            {
                data = Encoding.UTF8.GetBytes(string.Join("\n", values.Select(p => p.Key + "=" + p.Value)));
            }

            WriteSubset(SimDtmFdt3Ids.ParameterSubsetKey, data);
        }

        private void WriteSubset(string key, byte[] data)
        {
            if (dataset == null || dataset.InstanceData == null)
            {
                return;
            }

            // The frame's data set is changed inside a transaction (the frame locks it).
            LockResult lockResult = dataset.StartTransaction();
            bool ownTransaction = lockResult == LockResult.Locked;
            if (lockResult == LockResult.Failed)
            {
                throw new FdtLockDatasetException("The data set of the DTM could not be locked.");
            }

            try
            {
                if (dataset.InstanceData.TryGetValue(key, out IDataSubset subset))
                {
                    subset.WriteData(data);
                }
                else
                {
                    dataset.InstanceData.Add(key, data, "SimDtmFdt3 " + key);
                }

                if (ownTransaction)
                {
                    dataset.CommitTransaction();
                }
            }
            finally
            {
                if (ownTransaction)
                {
                    dataset.CloseTransaction(true);
                }
            }
        }
    }
}
