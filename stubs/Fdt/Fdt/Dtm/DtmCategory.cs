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

        // FDT 1.2 kinds of DTM as the runtime's FDT 1.2 utilities (037) derive them (from bus protocols and
        // component categories); own values, so that the names above keep their text.
        DeviceDTM,
        DeviceBusDTM,
        BusSuite,
        CommChannelDTM,
        ProjectDTM,

        // FDT 2: the category of a device type (own value, so that the names above keep their text)
        DeviceType,

        // the names the FDT 1.2 runtime's files compare with (own values, so that the names above keep their text)
        HostComponent,
        Fdt1HostApplication,
        Btm,
        BlockDevice,
        block,
        module,
        Generic,
        Base,
        DeviceTable,
        INVALID
    }
}
