// Stand-in for the FDT 2 common components: the data types of DTM data items.
namespace Fdt.Datatypes
{
    public enum Datatype
    {
        Bit,
        Bitenumeration,
        Enumeration,
        Float,
        FloatEarray,
        Integer,
        OctetBased,
        String,
        Unsigned
    }
}
