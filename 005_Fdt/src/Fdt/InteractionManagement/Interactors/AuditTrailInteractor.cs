/*
 * Forwards audit trail notifications to the wrapped IAuditTrail through a synchronous call
 * interactor made for each call. The wrapped interface raises no events, so both event hooks stay
 * empty.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IAuditTrail.
    /// </summary>
    internal class AuditTrailInteractor : Interactor<IAuditTrail>, IAuditTrail
    {
        public void Notify(FdtList<AuditTrailNotification> auditTrailNotifications, string description, bool isOnlineNotification)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            // The three type arguments fix which signature of the wrapped Notify is bound, and the
            // arguments follow in that order.
            synchronousCallInteractor.MethodCall<FdtList<AuditTrailNotification>, string, bool>(WrappedObject.Notify, auditTrailNotifications, description, isOnlineNotification);
        }

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
