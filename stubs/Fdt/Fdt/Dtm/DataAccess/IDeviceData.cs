// Stand-in for the FDT 2 common components: the device (online) data of a DTM.

namespace Fdt.Dtm.DataAccess
{
    public interface IDeviceData : IData
    {
        event ModifiedInDeviceChangedEventHandler ModifiedInDeviceChanged;
        ModificationInDevice ModifiedInDevice { get; }
    }
}
