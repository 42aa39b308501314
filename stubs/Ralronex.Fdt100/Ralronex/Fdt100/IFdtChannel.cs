// Stand-in for the FDT 1.2 type library (Ralronex.Fdt100): the COM interface IFdtChannel.
using System.Runtime.InteropServices;

namespace Ralronex.Fdt100
{
    [ComImport]
    [Guid("EA8B4D26-BA02-4A86-AAC3-8934DE7F9933")]
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface IFdtChannel
    {
        string GetChannelParameters(string parameterPath, string protocolId);
        string GetChannelPath();
        bool SetChannelParameters(string parameterPath, string protocolId, string xmlDocument);
    }
}
