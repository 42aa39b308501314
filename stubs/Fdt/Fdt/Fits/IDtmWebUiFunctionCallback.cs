// Stand-in for the FDT 3 common components: callbacks of a web user interface function to the frame.
namespace Fdt.Fits
{
    public interface IDtmWebUiFunctionCallback
    {
        void InitCallback(string id, DtmWebUiInitResult initResult);

        void CloseCallback(string id, DtmWebUiCloseResult closeResult, string functionResultXml);

        void CloseMeRequest(object sender);
    }
}
