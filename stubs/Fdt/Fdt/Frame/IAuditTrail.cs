// Stand-in for the FDT 2 common components: a DTM reports changes to the frame's audit trail.
using Fdt.Frame.AuditTrail;

namespace Fdt.Frame
{
    public interface IAuditTrail
    {
        void Notify(FdtList<AuditTrailNotification> auditTrailNotifications, string description, bool isOnlineNotification);
    }
}
