/*
 * Wraps a communication channel that the environment owns, not a parent DTM. The constructor takes
 * a channel reference from the environment and passes the channel to the base container's
 * initialization, and Dispose gives that reference back. GetCommChannelInfo reads a channel's
 * supported protocols without building a container, taking and releasing its own reference. Log
 * entries carry the channel id in place of a DTM id and label, because no DTM owns the channel.
 */
using System;
using System.Globalization;
using Fdt.Communication;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt2;

namespace MelmeNix.DtmRuntime.Fdt2
{
    /// <summary>
    /// Channel container for a channel owned by the environment rather than by a parent DTM; it holds a channel
    /// reference until disposed.
    /// </summary>
    internal class EnvCommChannelContainerFdt2 : CommChannelContainerFdt2
    {
        /// <summary>
        /// The environment that handed out the channel reference; the reference is owed back to it
        /// until Dispose.
        /// </summary>
        private IEnvironmentCommChannelsFdt2 mEnvChannels;

        public EnvCommChannelContainerFdt2(IBaseAspects referenceAspect, IEnvironmentCommChannelsFdt2 environment, string channelId)
            : base(referenceAspect, channelId)
        {
            mEnvChannels = environment;

            string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.CommChannelContainer004, channelId);
            LogEvent(LogEventTypeEnum.Debug, message);
            try
            {
                ICommunicationChannel channel = environment.GetChannelReference(channelId);
                InitializeCommunicationChannel(channel);
            }
            catch (Exception ex)
            {
                string error = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.CommChannelContainer002, channelId);
                // Any failure in getting or initializing the channel is rethrown as a
                // RuntimeFrameException naming the channel id, with the original exception passed
                // along.
                throw RuntimeFrameException.GetCausalException(this, error, ex);
            }
        }

        internal static CommChannelInfo GetCommChannelInfo(IBaseAspects aspects, IEnvironmentCommChannelsFdt2 environment, string channelId)
        {
            ICommunicationChannel commChannel = environment.GetChannelReference(channelId);
            // No reference was obtained, so nothing is released and the caller gets null instead
            // of an info.
            if (commChannel == null)
            {
                return null;
            }

            // The protocols are converted into the info before the release below, so the reference
            // is given back before returning.
            var result = new CommChannelInfo(channelId, Fdt2DatatypeHelper.ToBusProtocolCollection(commChannel.SupportedProtocols));
            environment.ReleaseChannelReference(channelId);
            return result;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Only explicit disposal logs; the reference release below runs whether or not
                // disposing is true.
                string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.CommChannelContainer005, ChannelId);
                LogChannelEvent(LogEventTypeEnum.Trace, message);
            }

            // The environment may be disposed after the respective DTM; the reference is released once.
            if (mEnvChannels != null)
            {
                mEnvChannels.ReleaseChannelReference(ChannelId);
                mEnvChannels = null;
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Environment channels belong to no DTM, so the DTM id and GUI label are empty.
        /// </summary>
        protected override string GetDtmId()
        {
            return string.Empty;
        }

        protected override string GetDtmSystemGuiLabel()
        {
            return string.Empty;
        }

        protected override void LogChannelEvent(LogEventTypeEnum eventType, string message, params object[] data)
        {
            // ChannelId fills both the DTM id and the label, so entries of different environment
            // channels stay distinguishable.
            LogEvent(new LogEvent
            {
                Type = eventType,
                Source = InternalModuleInfo.ModuleName,
                DtmId = ChannelId,
                DtmSystemGuiLabel = ChannelId,
                Message = message,
                Data = data
            });
        }
    }
}
