// Stand-in for the FDT 2 common components: whether the device's data differs from the DTM's data.

namespace Fdt.Dtm.DataAccess
{
    public enum ModificationInDevice
    {
        NotAvailable,
        NotModified,
        Modified
    }
}
