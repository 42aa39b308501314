/*
 * Exposes a parameterless CloseMeRequestHandler. Each call to it is forwarded to the caller-side
 * holder, which then runs the original handler.
 */
using Fdt.Dtm.Ui;

namespace AppDomainExtension.Carriers.CloseMeRequest
{
	internal class CalleCloseMeRequestCallbackHolder : CalleHolderBase
	{
		private readonly CallerCloseMeRequestCallbackHolder _originalDelegate;

		public CalleCloseMeRequestCallbackHolder(CallerCloseMeRequestCallbackHolder original) : base(original)
		{
			_originalDelegate = original;
		}

		void InvokeDelegate()
		{
			_originalDelegate.InvokeCallback();
		}

		public CloseMeRequestHandler GetCloseCallback()
		{
			return InvokeDelegate;
		}
	}
}
