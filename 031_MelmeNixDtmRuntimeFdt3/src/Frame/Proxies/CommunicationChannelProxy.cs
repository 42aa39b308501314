/*
 * Exposes an FDT3 communication channel to a DTM through a channel container. The constructor
 * requires an FDT3 container that yields a channel, and throws ArgumentException otherwise.
 * Communication and subscription proxies are created on first access. Communication gets a logging
 * proxy when a log identifier setting is present, and a plain proxy carrying the HART
 * interoperability flag otherwise. The supported protocol list is a copy of the channel's list,
 * extended with HART entries when that flag is on. Dispose releases the container once and drops
 * the channel.
 */
using System;
using System.Linq;
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Proxies
{
    internal class CommunicationChannelProxy : BaseAspectsFdt3, ICommunicationChannelProxy
    {
        /// <summary>
        /// Owned by this proxy: Dispose disposes it, and the null check keeps a second Dispose from
        /// doing so again.
        /// </summary>
        private ICommChannelContainerFdt3 mChannelContainer;
        private ICommunicationChannel mChannel;
        private ICommunication mCommunication; // only created when this communication channel is accessed from the DTM
        private ISubscription mSubscription; // only created when this communication channel is accessed from the DTM

        public CommunicationChannelProxy( IBaseAspects aspects, ICommChannelContainer channelContainer )
            : base( aspects )
        {
            // Both checks run at construction, so later members can use mChannel without null
            // tests.
            mChannelContainer = channelContainer as ICommChannelContainerFdt3
                ?? throw new ArgumentException( "Channel container is not a valid FDT3 communication channel container", "channelContainer" );

            mChannel = mChannelContainer.Fdt3CommunicationChannel
                      ?? throw new ArgumentException( "Failed to obtain channel from channel container", "channelContainer" );
        }

        ICommunication ICommunicationChannelProxy.Communication
        {
            get { return mCommunication ?? ( mCommunication = CreateCommunicationProxy() ); }
        }

        ISubscription ICommunicationChannelProxy.Subscription
        {
            get { return mSubscription ?? ( mSubscription = CreateSubscriptionProxy() ); }
        }

        IScanning ICommunicationChannelProxy.Scanning
        {
            get { return mChannel.Scanning; }
        }

        FdtList<BusCategory> ICommunicationChannelProxy.SupportedProtocols
        {
            get { return GetSupportedProtocols(); }
        }

        public void Dispose()
        {
            if( mChannelContainer != null )
            {
                mChannel = null;
                mChannelContainer.Dispose();
                mChannelContainer = null;
            }
        }

        private ICommunication CreateCommunicationProxy()
        {
            ICommunication frame3Communication = mChannel.Communication;
            if( frame3Communication != null )
            {
                // A non-empty identifier selects the logging proxy, which receives the channel's
                // communication object and the container's DTM id.
                var logIdentifier = base.Settings.GetSetting( ConfigKeys.CommLogIdentifier, null );
                if (!string.IsNullOrEmpty( logIdentifier ))
                {
                     return new LoggingCommunicationProxy( frame3Communication, logIdentifier, mChannelContainer.DtmId );
                }
               
                // The plain proxy wraps the whole channel together with the interoperability flag.
                return new CommunicationProxy( mChannel, BaseAspects.HartBasicAndFskInteroperabilityEnabled );
            }
            else
            {
                // Thrown when the channel offers no communication. Nothing is cached, so the next
                // access tries again.
                throw new InvalidOperationException();
            }
        }

        private ISubscription CreateSubscriptionProxy()
        {
            ISubscription frame3Subscription = mChannel.Subscription;
            if (frame3Subscription != null)
            {
               
               return new SubscriptionProxy(frame3Subscription);
            }
            
            // Null is not cached, so each access re-queries the channel.
            return null;
        }
        
        private FdtList<BusCategory> GetSupportedProtocols()
        {
            // A fresh list each call, so additions below never change the channel's own protocol
            // list.
            var result = new FdtList<BusCategory>();
            result.AddRange( mChannel.SupportedProtocols );

            // Runs only when the channel already offers HART Basic or FSK. It then adds whichever
            // of the two is missing as a Master category, for example Basic only becomes Basic
            // plus FSK.
            if (BaseAspects.HartBasicAndFskInteroperabilityEnabled)
            {
               // the channel does provide either HART Basic or HART FSK
               if (result.Any(protocol => HartOperations.IsHartBasicOrFsk(protocol.ProtocolId)))
               {
                  // add HART Basic and HART FSK where missing
                  if (!result.Any(protocol => HartOperations.IsHartBasic(protocol.ProtocolId)))
                  {
                     result.Add(new BusCategory(HartOperations.HartBasic, HartOperations.HartBasicName, BusCategory.CategoryType.Master));
                  }
                  if (!result.Any(protocol => HartOperations.IsHartFsk(protocol.ProtocolId)))
                  {
                     result.Add(new BusCategory(HartOperations.HartFsk, HartOperations.HartFskName, BusCategory.CategoryType.Master));
                  }
               }
            }

            // The extended list passes through the datatype helper before it is returned.
            return Fdt3DatatypeHelper.GetValidList(result);
        }
    }
}
