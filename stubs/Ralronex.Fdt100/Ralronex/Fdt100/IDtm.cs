// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IDtm of an FDT 1.2 DTM.
using System.Runtime.InteropServices;

namespace Ralronex.Fdt100
{
    [ComImport]
    [Guid("036D1481-387B-11D4-86E1-00E0987270B9")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IDtm
    {
    }
}
