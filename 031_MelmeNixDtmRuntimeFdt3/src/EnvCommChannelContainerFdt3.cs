/*
 * Wraps a communication channel owned by the environment rather than by a DTM. The constructor
 * logs, takes a channel reference from the environment and hands the channel to the base class;
 * any failure there is rethrown as a causal runtime exception naming the channel. Dispose gives
 * the reference back and clears the environment field, so a later Dispose does not release it
 * again. The static helper takes a temporary reference to read supported protocols. Log entries
 * use the channel id in place of a DTM id, because no DTM owns the channel.
 */
using System;
using System.Globalization;
using Fdt.Communication;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Common;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3
{
    internal class EnvCommChannelContainerFdt3 : CommChannelContainerFdt3
    {
        #region Member Variables

        /// <summary>
        /// Holds the environment while this container holds a channel reference; set to null once
        /// the reference is released.
        /// </summary>
        private IEnvironmentCommChannelsFdt3 mEnvChannels;

        #endregion

        #region Construction 

        public EnvCommChannelContainerFdt3( IBaseAspects referenceAspect, IEnvironmentCommChannelsFdt3 environment, string channelId )
            : base( referenceAspect, channelId )
        {
            mEnvChannels = environment;

            string message = string.Format( CultureInfo.InvariantCulture, 
                Resources.CommChannelContainerResources.CommChannelContainer004, channelId );

            LogEvent( LogEventTypeEnum.Debug, message );
            try
            {
                // Taking this reference obliges a matching ReleaseChannelReference, which Dispose
                // performs.
                ICommunicationChannel channel = environment.GetChannelReference( channelId );
                InitializeCommunicationChannel( channel );
            }
            catch( Exception ex )
            {
                string error = string.Format( CultureInfo.InvariantCulture,
                    Resources.CommChannelContainerResources.CommChannelContainer002, channelId );

                // The original exception is kept as the cause, and the message carries the channel
                // id.
                throw RuntimeFrameException.GetCausalException( this, error, ex );
            }
        }
        
        #endregion
        
        #region Public Static Functions
   
        /// <summary>
        /// Reads a channel's id and supported protocols without keeping the channel. Returns null
        /// when the environment has no channel with that id.
        /// </summary>
        internal static CommChannelInfo GetCommChannelInfo(IBaseAspects aspects, IEnvironmentCommChannelsFdt3 environment, string channelId )
        {
            ICommunicationChannel commChannel = environment.GetChannelReference( channelId );

            if( commChannel == null )
            {
                // No reference was obtained, so nothing is released.
                return null;
            }

            var supportedProtocols = Fdt3DatatypeHelper.ToBusProtocolCollection( commChannel.SupportedProtocols );
            var result = new CommChannelInfo( channelId, supportedProtocols );
           
            // Released after the protocol list has been converted, so the channel is not used
            // after its reference is given back.
            environment.ReleaseChannelReference( channelId );
            return result;
        }

        #endregion

        #region Protected Functions

        /// <summary>
        /// Both branches release the environment reference and clear the field. The disposing
        /// branch also writes a trace entry first.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( !disposing )
            {
                // The environment is disposed after the respective DTM was already disposed.
                if( mEnvChannels != null )
                {
                   mEnvChannels.ReleaseChannelReference( ChannelId );
                   mEnvChannels = null;
                }
            }
            else
            {
                string message = string.Format( CultureInfo.InvariantCulture, 
                    Resources.CommChannelContainerResources.CommChannelContainer005, ChannelId );

                LogChannelEvent( LogEventTypeEnum.Trace, message );
            
                // The environment is disposed after the respective DTM was already disposed.
                if( mEnvChannels != null )
                {
                   mEnvChannels.ReleaseChannelReference( ChannelId );
                   mEnvChannels = null;
                }
            }
            
            base.Dispose( disposing );
        }

        /// <summary>
        /// An environment channel has no owning DTM, so the id and label are empty; LogChannelEvent
        /// uses the channel id instead.
        /// </summary>
        protected override string GetDtmId()
        {
            return string.Empty;
        }
        
        protected override string GetDtmSystemGuiLabel()
        {
            return string.Empty;
        }

        protected override void LogChannelEvent( LogEventTypeEnum eventType, string message, params object[] data )
        {
            // The channel id fills both the DTM id and the label, so entries for this container
            // can be told apart by channel.
            var logEvent = new LogEvent
            {
                Type = eventType, 
                Source = "DtmRuntimeFactoryProjectScopeFdt3", 
                DtmId = ChannelId,
                DtmSystemGuiLabel = ChannelId, 
                Message = message,
                Data = data
            };

            LogEvent( logEvent );
        }

        #endregion
    }
}
