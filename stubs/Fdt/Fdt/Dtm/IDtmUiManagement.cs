// Stand-in for the FDT 3 common components: the DTM's register of the user interfaces the frame has opened.
using System;

namespace Fdt.Dtm
{
    public interface IDtmUiManagement
    {
        void RegisterUserInterface(int functionId, Guid invokeId);

        void UnregisterUserInterface(Guid invokeId);
    }
}
