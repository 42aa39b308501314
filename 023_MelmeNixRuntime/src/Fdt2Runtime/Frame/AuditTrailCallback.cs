/*
 * Receives audit trail notifications from a DTM and forwards them, tagged with the system tag of
 * the DTM container, to the event logging aspect when one is present.
 */
using System;

using Fdt;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2.Frame
{
    /// <summary>
    /// Implementation of the IAuditTrail callback.
    /// </summary>
    /// <remarks>
    /// Called by the FDT 2 DTM. Triggers the <see cref="AuditTrailEvent"/>.
    /// </remarks>
    internal class AuditTrailCallback : BaseAspectsFdt2, IAuditTrail
    {
        readonly Guid _callerSystemTag;

        public AuditTrailCallback(IBaseAspects baseAspects) : base(baseAspects)
        {
            // The tag is read once, at construction, so an IDtmContainer must already be
            // registered.
            _callerSystemTag = IocContainer.Resolve<IDtmContainer>().SystemTag;
        }

        public void Notify(FdtList<AuditTrailNotification> auditTrailNotifications, string description, Boolean isOnlineNotification)
        {
            // Without an event logging aspect, notifications are dropped without any report.
            if (EventLoggingAspect != null)
            {
                var auditTrailEventArgs = new AuditTrailEvent(_callerSystemTag, auditTrailNotifications, description, isOnlineNotification);
                EventLoggingAspect.NotifyAuditTrail(auditTrailEventArgs);
            }
        }
    }
}
