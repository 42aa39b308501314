// Stand-in for the FDT 2 common components: the instance (offline) data of a DTM.

namespace Fdt.Dtm.DataAccess
{
    public interface IInstanceData : IData
    {
        event ModifiedInDtmChangedEventHandler ModifiedInDtmChanged;
        event DataInfoChangedEventHandler DataValueChanged;
        ModificationInDtm ModifiedInDtm { get; }
    }
}
