/*
 * Presents a SubscriptionCallback that wraps each TransactionResponse in a carrier chosen by
 * ParameterCarrierFactory and passes it to the caller-side holder. That holder unpacks the
 * response and calls the original subscription callback.
 */
using Fdt.Communication;

namespace AppDomainExtension.Carriers.SubscriptionCallback
{
	internal class CalleSubscriptionCallbackHolder : CalleHolderBase
	{
		private readonly CallerSubscriptionCallbackHolder _callerSubscriptionCallback;

		public CalleSubscriptionCallbackHolder(CallerSubscriptionCallbackHolder callerSubscriptionCallback)
			: base(callerSubscriptionCallback)
		{
			_callerSubscriptionCallback = callerSubscriptionCallback;
		}

		void InvokeDelegate(TransactionResponse transactionResponse)
		{
			_callerSubscriptionCallback.InvokeCallback(Parameter.ParameterCarrierFactory.Create(transactionResponse));
		}

		public Fdt.Communication.SubscriptionCallback GetSubscriptionCallback()
		{
			return InvokeDelegate;
		}
	}
}
