/*
 * Base for remoted objects that live until they are explicitly disconnected.
 */
using System;
using System.Runtime.Remoting;

namespace AppDomainExtension.Marshaller
{
    internal abstract class MarshallerBase : MarshalByRefObject
    {
        public void Disconnect()
        {
            RemotingServices.Disconnect(this);
        }

        public override object InitializeLifetimeService()
        {
            // A null lease means remoting never expires this object on its own.
            return null;
        }
    }
}
