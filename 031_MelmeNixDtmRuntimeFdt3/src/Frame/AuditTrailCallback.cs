using System;
using System.Linq;
using Fdt;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt3.Frame
{
    /// <summary>
    /// The frame's IAuditTrail for an FDT 3 DTM: each notice goes to the frame's event log as an
    /// <see cref="AuditTrailEvent"/> of the DTM that sent it.
    /// (Written like the FDT 2 runtime's AuditTrailCallback.)
    /// </summary>
    internal class AuditTrailCallback : BaseAspectsFdt3, IAuditTrail
    {
        private readonly string mDtmId;

        public AuditTrailCallback(IBaseAspects baseAspects)
            : base(baseAspects)
        {
            var container = IocContainer.Resolve<IDtmContainer>(false);
            mDtmId = container != null ? container.DtmId : null;
        }

        public void Notify(FdtList<AuditTrailNotification> auditTrailNotifications, string description, bool isOnlineNotification)
        {
            // Without an event log the notices are dropped, as the FDT 2 runtime does.
            if (EventLoggingAspect == null)
            {
                return;
            }

            EventLoggingAspect.NotifyAuditTrail(new AuditTrailEvent
            {
                DtmId = mDtmId,
                Message = description,
            });
        }
    }
}
