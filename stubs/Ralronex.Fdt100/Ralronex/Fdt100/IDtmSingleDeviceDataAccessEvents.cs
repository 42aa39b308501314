// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtmSingleDeviceDataAccessEvents.
namespace Ralronex.Fdt100
{
    public interface IDtmSingleDeviceDataAccessEvents
    {
        void OnDeviceItemListChanged(string deviceTag);
        void OnItemListResponse(string commandId, string result);
        void OnReadResponse(string commandId, string itemValue);
        void OnWriteResponse(string commandId, string itemValue);
    }
}
