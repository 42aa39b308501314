// Stand-in for the FDT 2 common components: category of a DTM type.
namespace Fdt.Dtm
{
    public enum DtmCategory
    {
        Device,
        Communication,
        Gateway,
        Block,
        Module,
        GatewayFunction,
        CommDTM,
        DeviceTypeDtm,
        ProtocolDTM,

        // FDT 3 names
        Master,
        Slave,
        Mixed,
        Bridge,
        DtmSystem,

        // FDT 1.2 names as the runtime's FDT 1.2 utilities (037) use them; which category each stands for is a
        // guess from how they are derived there (bus protocols, component categories).
        DeviceDTM = Device,
        DeviceBusDTM = Gateway,
        BusSuite = Communication,
        CommChannelDTM = CommDTM,
        ProjectDTM = DeviceTypeDtm
    }
}
