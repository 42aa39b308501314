/*
 * Forwards IAuditTrail.Notify to a remote object as a synchronous call named Notify, passing the
 * notification list, the description and the online flag in that order; the class declares no
 * fields of its own.
 */
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class AuditTrailRemoteProxy : RemoteProxyBase, IAuditTrail
    {
        public AuditTrailRemoteProxy(
            Messages.ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        void IAuditTrail.Notify(FdtList<Frame.AuditTrail.AuditTrailNotification> auditTrailNotifications, string description, bool isOnlineNotification)
        {
            InvokeSynchroneousMethodVoid("Notify", auditTrailNotifications, description, isOnlineNotification);
        }

    }
}
