/*
 * A MarshalByRefObject identified by a Guid. Its lease never expires because
 * InitializeLifetimeService returns null, and Disconnect removes it from remoting.
 */
using System;
using System.Runtime.Remoting;

namespace AppDomainExtension.Carriers.AsyncResult
{
	internal class CalleAsyncResultCarrier : MarshalByRefObject
	{
		internal CalleAsyncResultCarrier(Guid id)
		{
			Id = id;
		}

		public Guid Id { get; private set; }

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
