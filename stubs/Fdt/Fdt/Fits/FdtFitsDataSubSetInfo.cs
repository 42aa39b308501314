// Stand-in for the FDT 3 common components: a data subset changed in a transaction, as told to a web user interface.
namespace Fdt.Fits
{
    public class FdtFitsDataSubSetInfo
    {
        public string key { get; set; }

        public string descriptor { get; set; }
    }
}
