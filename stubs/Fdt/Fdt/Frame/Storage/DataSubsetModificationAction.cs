// Stand-in for the FDT 2 common components: how a data subset changed.
namespace Fdt.Frame.Storage
{
    public enum DataSubsetModificationAction
    {
        Added,
        Changed,
        Deleted
    }
}
