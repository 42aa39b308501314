/*
 * Keeps the original abort callback inside a MarshalByRefObject so the Calle holder reaches it by
 * reference. InvokeCallback rebuilds the message from its carrier with Get and passes it on.
 */
using Fdt.Communication;
using AppDomainExtension.Carriers.Parameter;

namespace AppDomainExtension.Carriers.AbortCallback
{
	internal class CallerAbortCallbackHolder : CallerHolderBase
	{
		private readonly Fdt.Communication.AbortCallback _abortCallback;

		public CallerAbortCallbackHolder(Fdt.Communication.AbortCallback abortCallback)
		{
			_abortCallback = abortCallback;
		}

		public void InvokeCallback(ParameterCarrier<AbortMessage> abortMessage)
		{
			_abortCallback(abortMessage.Get());
		}
	}
}
