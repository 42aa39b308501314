// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmSingleDeviceDataAccess.
namespace Ralronex.Fdt100
{
    public interface IDtmSingleDeviceDataAccess
    {
        bool ItemListRequest(string invokeId);
        bool ReadRequest(string invokeId, string itemSelectionList);
        bool WriteRequest(string invokeId, string itemList);
        bool CancelRequest(string invokeId);
    }
}
