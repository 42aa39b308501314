// Stand-in for the FDT 3 common components: a data subset of a DTM's dataset in an import/export file.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ImportExportDataSubset : FdtDatatype<ImportExportDataSubset>
    {
        public ImportExportDataSubset()
        {
        }

        public ImportExportDataSubset(string key, byte[] data)
        {
            Key = key;
            Data = data;
        }

        [DataMember]
        public string Key { get; set; }

        [DataMember]
        public byte[] Data { get; set; }

        [DataMember]
        public string Descriptor { get; set; }
    }
}
