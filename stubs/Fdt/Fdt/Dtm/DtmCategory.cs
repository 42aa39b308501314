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
        ProtocolDTM
    }
}
