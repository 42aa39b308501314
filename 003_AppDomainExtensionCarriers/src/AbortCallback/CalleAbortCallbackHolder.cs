/*
 * Wraps a caller-side abort holder in a local AbortCallback delegate. Each incoming abort message
 * is packed into a parameter carrier and forwarded to that holder, which unpacks it before calling
 * the original callback.
 */
using Fdt.Communication;

namespace AppDomainExtension.Carriers.AbortCallback
{
	internal class CalleAbortCallbackHolder : CalleHolderBase
	{
		private readonly CallerAbortCallbackHolder _callerCallback;

		public CalleAbortCallbackHolder(CallerAbortCallbackHolder callerCallback) : base(callerCallback)
		{
			_callerCallback = callerCallback;
		}

		void InvokeDelegate(AbortMessage abortMessage)
		{
			var carrier = Parameter.ParameterCarrierFactory.Create(abortMessage);
			_callerCallback.InvokeCallback(carrier);
		}

		public Fdt.Communication.AbortCallback GetAbortCallback()
		{
			return InvokeDelegate;
		}
	}
}
