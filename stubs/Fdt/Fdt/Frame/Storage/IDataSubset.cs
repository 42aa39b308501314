// Stand-in for the FDT 2 common components: a keyed piece of DTM instance data.
namespace Fdt.Frame.Storage
{
    public interface IDataSubset
    {
        string Key { get; }

        string Descriptor { get; set; }

        byte[] ReadData();

        void WriteData(byte[] value);
    }
}
