// Stand-in for the FDT 2 common components: the static functions a DTM offers for a device type.

namespace Fdt.Dtm.Functions
{
    public interface IStaticFunctionInformation
    {
        StaticFunctionInfo GetStaticFunctions(TypeInfo type);
    }
}
