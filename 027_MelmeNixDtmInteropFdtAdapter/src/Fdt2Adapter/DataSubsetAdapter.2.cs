/*
 * Wraps an external data subset. Key and Descriptor are read from it, Descriptor changes are
 * written back, and the byte arrays of ReadData and WriteData are passed through as returned or
 * given.
 */
using Fdt.Frame.Storage;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DataSubsetAdapter : IDataSubset
    {

        public string Key {
            get
            {
                return _externalDataSubset.Key;
            }
        }

        public string Descriptor {

            get
            {
                return _externalDataSubset.Descriptor;
            }
            set
            {
                // Setting Descriptor takes effect on the external subset at once; the adapter
                // keeps no copy of its own.
                _externalDataSubset.Descriptor = value;
            }
                
        }

        public byte[] ReadData()
        {
            return _externalDataSubset.ReadData();
        }

        public void WriteData(byte[] data)
        {
            _externalDataSubset.WriteData(data);
        }
    }
}
