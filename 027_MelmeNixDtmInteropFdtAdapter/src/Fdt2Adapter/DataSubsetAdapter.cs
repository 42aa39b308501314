/*
 * Presents a stored data subset through the Fdt.Interfaces shape. Key is read-only, Descriptor is
 * read-write, and ReadData and WriteData hand byte arrays to the inner subset and back.
 */
using Fdt = Fdt.Interfaces;
using Fdt2 = Fdt;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class DataSubsetAdapter : Fdt.Frame.Storage.IDataSubset
    {
        public string Key => adaptedInterface.Key;

        public string Descriptor
        {
            get
            {
                return adaptedInterface.Descriptor;
            }
            set
            {
                adaptedInterface.Descriptor = value;
            }
        }

        /// <summary>
        /// The array comes straight from the inner subset, and this adapter makes no copy.
        /// </summary>
        public byte[] ReadData()
        {
            return adaptedInterface.ReadData();
        }

        public void WriteData(byte[] data)
        {
            adaptedInterface.WriteData(data);
        }
    }
}
