// Stand-in for the FDT 2 common components: custom configuration of the instance data.

namespace Fdt.Dtm.AccessControl
{
    public interface IInstanceCustomConfiguration : ICustomConfiguration
    {
    }
}
