// Stand-in for the FDT 3 common components: how a DTM took an address the frame set.
namespace Fdt.Communication
{
    public enum DeviceAddressSettingResult
    {
        Unchanged,
        Changed,
        CannotChanged,
        ResetRequired,
        CorruptOrNotAvailable,

        // FDT 2 names
        Successful = Changed,
        AlreadySet = Unchanged,
        Failed = CannotChanged,
        NotSupported,
        IgnoredNoHardware
    }
}
