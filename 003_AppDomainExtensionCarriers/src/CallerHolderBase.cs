/*
 * Base for the caller-side holders: a MarshalByRefObject whose lease never expires, so it stays
 * registered until Disconnect is called.
 */
using System;
using System.Runtime.Remoting;

namespace AppDomainExtension.Carriers
{
	internal class CallerHolderBase : MarshalByRefObject
	{
		public void Disconnect()
		{
			RemotingServices.Disconnect(this);
		}

		public override object InitializeLifetimeService()
		{
			return null;
		}
	}
}
