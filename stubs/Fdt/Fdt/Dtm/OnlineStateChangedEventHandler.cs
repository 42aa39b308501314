// Stand-in for the FDT 2 common components: raised when a DTM's online state changes.
using System;
using Fdt.Communication;

namespace Fdt.Dtm
{
    public delegate void OnlineStateChangedEventHandler(Guid dtmSystemTag, OnlineState onlineState, CommunicationError communicationError);
}
