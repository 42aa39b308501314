/*
 * Exposes an ICommunicationChannel across a remoting boundary by handing out remoteable wrappers
 * for its communication, subscription, scanning and sub-topology parts instead of the parts
 * themselves. Each wrapper is built from the wrapped channel, reached through RealObject, at the
 * moment its property is read, so callers get a new marshaller on every read and null wherever the
 * channel lacks that part. The supported protocol list is not wrapped but passed to
 * ParameterCarrierFactory.Create to produce a parameter carrier.
 */
using Fdt.Communication;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    internal class CommunicationChannelMarshaller : MarshallerBase<ICommunicationChannel>, ICommunicationChannelRemoteable
    {
        internal CommunicationChannelMarshaller(ICommunicationChannel realObject) : base(realObject) { }

        public ICommunicationRemoteable Communication
        {
            // A null part stays null for the caller instead of becoming a wrapper around null, and
            // the three properties below follow the same pattern.
            get
            {
                if(RealObject.Communication != null)
                {
                    return new CommunicationMarshaller(RealObject.Communication);
                }
                else
                {
                    return null;
                }
            }
        }

        public ISubscriptionRemoteable Subscription
        {
            get
            {
                if(RealObject.Subscription != null)
                {
                    return new SubscriptionMarshaller(RealObject.Subscription);
                }
                else
                {
                    return null;
                }
            }
        }

        public IScanningRemoteable Scanning
        {
            get
            {
                if(RealObject.Scanning != null)
                {
                    return new ScanningMarshaller(RealObject.Scanning);
                }
                else
                {
                    return null;
                }
            }
        }

        public ISubTopologyRemoteable SubTopology
        {
            get
            {
                if(RealObject.SubTopology != null)
                {
                    return new SubTopologyMarshaller(RealObject.SubTopology);
                }
                else
                {
                    return null;
                }
            }
        }



        public Carriers.Parameter.ParameterCarrier<Fdt.FdtList<Fdt.BusCategory>> SupportedProtocols
        {
            get
            {
                return Carriers.Parameter.ParameterCarrierFactory.Create(RealObject.SupportedProtocols);
            }
        }
    }
}
