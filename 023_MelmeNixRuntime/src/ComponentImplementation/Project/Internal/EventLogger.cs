/*
 * Passes log events and audit trail notifications to the event logging aspect it has from its base
 * class, and silently drops them when no aspect is set.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Project.Internal
{
  using MelmeNix.Runtime.Callbacks;
  using MelmeNix.Runtime.Utilities;


  internal class EventLogger : BaseAspectsCore, ILogEventListener
  {
    public EventLogger(IBaseAspects parent)
      : base(parent)
    {
    }


    void ILogEventListener.LogEvent(LogEvent evt)
    {
      if (this.EventLoggingAspect != null)
      {
        this.EventLoggingAspect.LogEvent(evt);
      }
    }


    public void NotifyAuditTrail(AuditTrailEvent evt)
    {
      if (this.EventLoggingAspect != null)
      {
        this.EventLoggingAspect.NotifyAuditTrail(evt);
      }
    }
  }
}
