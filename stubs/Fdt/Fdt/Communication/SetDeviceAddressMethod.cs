// Stand-in for the FDT 2 common components: how child device addresses are set.

namespace Fdt.Communication
{
    public enum SetDeviceAddressMethod
    {
        Default,
        User,
        Interactive,
        Automatic,
        Batch,
        Set,
        Transient,
        CreateTransient,
        CreatePersistent
    }
}
