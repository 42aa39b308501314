/*
 * Holds the original subscription callback in a by-reference holder. InvokeCallback rebuilds the
 * TransactionResponse from its carrier with Get and passes that copy to the callback.
 */
using Fdt.Communication;
using AppDomainExtension.Carriers.Parameter;

namespace AppDomainExtension.Carriers.SubscriptionCallback
{
	internal class CallerSubscriptionCallbackHolder : CallerHolderBase
	{
		private readonly Fdt.Communication.SubscriptionCallback _subscriptionCallback;

		public CallerSubscriptionCallbackHolder(Fdt.Communication.SubscriptionCallback subscriptionCallback)
		{
			_subscriptionCallback = subscriptionCallback;
		}

		public void InvokeCallback(ParameterCarrier<TransactionResponse> transactionResponse)
		{
			_subscriptionCallback(transactionResponse.Get());
		}
	}
}
