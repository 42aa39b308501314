// Stand-in for the FDT 3 common components: the dataset of a DTM in an import/export file.
using System;
using System.Runtime.Serialization;

namespace Fdt.Frame.ImportExport
{
    [Serializable]
    [DataContract(Namespace = "http://fdt.org/Fdt")]
    public class ImportExportDataset : FdtDatatype<ImportExportDataset>
    {
        public ImportExportDataset()
        {
        }

        public ImportExportDataset(Guid formatId, FdtList<ImportExportDataSubset> instanceData)
        {
            FormatId = formatId;
            InstanceData = instanceData;
        }

        [DataMember]
        public Guid FormatId { get; set; }

        [DataMember]
        public FdtList<ImportExportDataSubset> InstanceData { get; set; }

        [DataMember]
        public FdtList<ImportExportDataSubset> BulkData { get; set; }
    }
}
