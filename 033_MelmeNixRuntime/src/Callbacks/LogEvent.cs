using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// One log entry that the runtime hands to the caller's <see cref="ILogEventListener"/>.
    /// </summary>
    [Serializable]
    public class LogEvent
    {
        public LogEvent()
        {
            Time = DateTime.Now;
        }

        public DateTime Time { get; set; }

        public LogEventTypeEnum Type { get; set; }

        public string Source { get; set; }

        public string Message { get; set; }

        public object[] Data { get; set; }

        public string DtmId { get; set; }

        public string DtmSystemGuiLabel { get; set; }

        /// <summary>(FDT 3 runtime) The classification a DTM gave its trace entry.</summary>
        public string Classification { get; set; }

        public override string ToString()
        {
            return string.Format("{0:HH:mm:ss.fff} {1} {2}{3}: {4}", Time, Type, Source,
                string.IsNullOrEmpty(DtmSystemGuiLabel) ? string.Empty : " [" + DtmSystemGuiLabel + "]", Message);
        }
    }
}

namespace MelmeNix.Runtime.Callbacks
{

    /// <summary>
    /// An audit trail entry (who changed what on which DTM) handed to the caller's listener.
    /// </summary>
    [Serializable]
    public class AuditTrailEvent
    {
        public AuditTrailEvent()
        {
            Time = DateTime.Now;
        }

        /// <summary>An entry an FDT 2 DTM reports (its notifications of changed parameters and ended functions).</summary>
        public AuditTrailEvent(Guid dtmSystemTag, Fdt.FdtList<Fdt.Frame.AuditTrail.AuditTrailNotification> notifications, string description, bool isOnlineNotification)
            : this()
        {
            DtmId = GuidConverter.GuidToString(dtmSystemTag);
            Message = description;
            Notifications = notifications;
            IsOnlineNotification = isOnlineNotification;
        }

        public Fdt.FdtList<Fdt.Frame.AuditTrail.AuditTrailNotification> Notifications { get; set; }

        public bool IsOnlineNotification { get; set; }

        public DateTime Time { get; set; }

        public string DtmId { get; set; }

        public string Message { get; set; }
    }
}
