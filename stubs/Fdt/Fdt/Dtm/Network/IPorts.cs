// Stand-in for the FDT 2 common components: the ports of a DTM's device.
using System;

namespace Fdt.Dtm.Network
{
    public interface IPorts
    {
        IAsyncResult BeginGetPortInfo(AsyncCallback callback, object asyncState);
        PortInfo EndGetPortInfo(IAsyncResult asyncResult);
    }
}
