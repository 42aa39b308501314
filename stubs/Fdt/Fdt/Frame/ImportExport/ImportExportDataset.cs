// Stand-in for the FDT 3 common components: the dataset of a DTM in an import/export file.
namespace Fdt.Frame.ImportExport
{
    public class ImportExportDataset
    {
    }
}
