// Stand-in for the FDT 2 common components: raised when a DTM starts or stops communicating.
using System;

namespace Fdt.Dtm
{
    public delegate void CommunicationInProgressChangedEventHandler(Guid dtmSystemTag, bool communicationInProgress);
}
