// Stand-in for the FDT 2 common components: hands exported data subsets to an import.
using System;

namespace Fdt.Frame.ImportExport
{
    public class DataSubsetProvider
    {
        public DataSubsetProvider(string key, byte[] data, string descriptor)
        {
            Key = key;
            Data = data;
            Descriptor = descriptor;
        }

        public string Key { get; private set; }

        public byte[] Data { get; private set; }

        public string Descriptor { get; private set; }
    }
}
