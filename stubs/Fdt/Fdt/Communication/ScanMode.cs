// Stand-in for the FDT 3 common components: whether a scan runs with the user waiting (front end) or in the background.
namespace Fdt.Communication
{
    public enum ScanMode
    {
        Frontend,
        Background,

        // FDT 1.2: scan again, replacing the former result
        Refresh
    }
}
