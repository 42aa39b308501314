// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtContainer.
using System.Runtime.InteropServices;

namespace Ralronex.Fdt100
{
    [ComImport]
    [Guid("2DB78340-922C-4EDB-A998-C01D2C79FB65")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IFdtContainer
    {
        string GetXmlSchemaPath();
        bool LockDataSet(string systemTag);
        bool SaveRequest(string systemTag);
        bool UnlockDataSet(string systemTag);
    }
}
