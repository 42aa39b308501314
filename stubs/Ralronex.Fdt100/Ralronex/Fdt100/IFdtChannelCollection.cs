// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannelCollection.
using System.Collections;
using System.Runtime.InteropServices;

namespace Ralronex.Fdt100
{
    [ComImport]
    [Guid("77CA66A2-484B-4B1B-9F5C-5D413FB40C52")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IFdtChannelCollection
    {
        IFdtChannel get_Item(ref object pvarIndex);
        int Count { get; }
        IEnumerator GetEnumerator();
    }
}
