/*
 * Forwards IAuditTrail.Notify to a remote object as a synchronous void call named "Notify",
 * passing the notification list, description and online flag in that order.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.AuditTrail;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class AuditTrailRemoteProxy : RemoteProxyBase, Fdt.Frame.IAuditTrail
    {
        public AuditTrailRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable,
            IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        void Fdt.Frame.IAuditTrail.Notify(Fdt.FdtList<AuditTrailNotification> auditTrailNotifications, string description,
            bool isOnlineNotification)
        {
            // The remote member is chosen by this name string alone, and the arguments follow the
            // interface's parameter order.
            InvokeSynchroneousMethodVoid("Notify", auditTrailNotifications, description, isOnlineNotification);
        }
    }
}
