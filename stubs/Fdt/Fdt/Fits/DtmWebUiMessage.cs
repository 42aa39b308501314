// Stand-in for the FDT 3 common components: a DTM specific message to a web user interface.
namespace Fdt.Fits
{
    public class DtmWebUiMessage
    {
        public string messageType { get; set; }

        public object messageData { get; set; }
    }
}
