// Stand-in for the FDT 3 CLR extension: entry class of a CLR extension, hands out an object loader for a surrogate.
namespace Fdt.ClrExtension
{
    public interface IClrExtensionProxy
    {
        IObjectLoader GetObjectLoader(SurrogateTarget surrogateTarget, SurrogateConfiguration surrogateConfiguration);
    }
}
