/*
 * Container for one communication channel of an FDT 2 parent DTM. The constructor fetches the
 * channel from the parent by id and hands it to the base class. It then registers a reference
 * holder in the parent's client references for as long as the container lives. DTM id, GUI label
 * and logging are forwarded to the parent. Disposing logs, drops the parent and releases the
 * reference.
 */
using System.Globalization;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    ///     The container of a communication channel of an FDT 2 parent DTM; it holds a client reference on the parent
    ///     DTM while it exists.
    /// </summary>
    internal class DtmCommChannelContainerFdt2 : CommChannelContainerFdt2
    {
        private readonly ReferenceHolder m_containerReference;
        private IDtmContainerFdt2 m_dtm;

        public DtmCommChannelContainerFdt2(IBaseAspects baseAspects, IDtmContainerFdt2 dtm, string channelId) : base(baseAspects, channelId)
        {
            m_dtm = dtm;
            // This must run before the base class members are used, since they all read the
            // channel stored by InitializeCommunicationChannel.
            InitializeCommunicationChannel(m_dtm.GetCommunicationChannel(channelId));

            m_containerReference = new ReferenceHolder(dtm.ClientReferences, this, "Communication channel container of " + channelId);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                var message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.CommChannelContainer005, ChannelId);
                // Logging goes through the parent DTM, so it happens before the parent reference
                // is cleared.
                LogChannelEvent(LogEventTypeEnum.Method, message);

                // The id, label and logging overrides dereference the parent, so none of them can
                // be used after disposal.
                m_dtm = null;

                m_containerReference?.Dispose();
            }

            base.Dispose(disposing);
        }

        protected override string GetDtmId()
        {
            return m_dtm.DtmId;
        }

        protected override string GetDtmSystemGuiLabel()
        {
            return m_dtm.SystemGuiLabel;
        }

        protected override void LogChannelEvent(LogEventTypeEnum type, string message, params object[] parameters)
        {
            m_dtm.LogDtmEvent(type, message, parameters);
        }
    }
}
