// Stand-in for the FDT 2 common components: which dictionary of a data set a change belongs to.
namespace Fdt.Frame.Storage
{
    public enum SubsetDictionary
    {
        InstanceData,
        BulkDataProject
    }
}
