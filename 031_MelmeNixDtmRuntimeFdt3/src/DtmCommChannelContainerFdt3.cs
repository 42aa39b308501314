using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using System.Globalization;

namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    ///     Represents SyntopNode for every comm channel in DTM.
    /// </summary>
    internal class DtmCommChannelContainerFdt3 : CommChannelContainerFdt3
    {
        private readonly ReferenceHolder m_containerReference;
        private IDtmContainerFdt3 m_dtm;

        /// <summary>
        ///     Initializes a new instance of the <see cref="DtmCommChannelContainerFdt3" /> class.
        /// </summary>
        /// <param name="baseAspects">Provides resources related to culture and logging</param>
        /// <param name="dtm">DTM container that owns this channel</param>
        /// <param name="channelId">Id of the communication channel</param>
        public DtmCommChannelContainerFdt3(IBaseAspects baseAspects, IDtmContainerFdt3 dtm, string channelId) : base(baseAspects, channelId)
        {
            // The proxy taken from CommChannelProxies is disposed right after the channel is read
            // from it, so only the channel object is kept.
            m_dtm = dtm;
            using(var holder = (IFdt3CommChannelProxy)m_dtm.CommChannelProxies[channelId])
            {
                InitializeCommunicationChannel(holder.FDTChannel);
            }

            // Registers this container in the DTM client references; disposing the holder removes
            // that registration.
            m_containerReference = new ReferenceHolder(dtm.ClientReferences, this, "Communication channel container of " + channelId);
        }

        protected override void Dispose(bool disposing)
        {
            if(disposing)
            {
                // The log message is written before m_dtm is cleared, because LogChannelEvent
                // needs the DTM.
                var message = string.Format(CultureInfo.InvariantCulture, CommChannelContainerResources.CommChannelContainer005, ChannelId);
                LogChannelEvent(LogEventTypeEnum.Method, message);

                // release dtm refrences for garbage collection
                m_dtm = null;

                m_containerReference?.Dispose();
            }

            // The base class raises Disposed after the local cleanup; after a managed dispose,
            // DtmId, the GUI label and logging throw because m_dtm is null.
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
