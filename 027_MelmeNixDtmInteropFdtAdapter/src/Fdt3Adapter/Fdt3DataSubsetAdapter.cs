/*
 * Exposes qn as an IDataSubset with no caching. Key and descriptor are read and written on qn each
 * time. This adapter makes no copy of the byte arrays it passes to or returns from qn.
 */
using Fdt.Frame.Storage;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
    internal partial class Fdt3DataSubsetAdapter : Fdt.Frame.Storage.IDataSubset
    {
        public string Key
        {
            get { return qn.Key; }
        }

        public string Descriptor
        {
            get { return qn.Descriptor; }
            set { qn.Descriptor = value; }
        }

        public byte[] ReadData()
        {
            return qn.ReadData();
        }

        public void WriteData(byte[] data)
        {
            qn.WriteData(data);
        }
    }
}
