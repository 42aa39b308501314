/*
 * Hands out a CancelEventHandler that asks the caller-side holder and returns its boolean answer
 * unchanged. The handler takes no arguments, so nothing is wrapped in a carrier.
 */
using Fdt.Frame.Ui;

namespace AppDomainExtension.Carriers.CancelEvent
{
	internal class CalleCancelEventHandlerHolder : CalleHolderBase
	{
		private readonly CallerCancelEventHandlerHolder _callerCancelEventHandlerHolder;

		public CalleCancelEventHandlerHolder(CallerCancelEventHandlerHolder callerCancelEventHandlerHolder)
			: base(callerCancelEventHandlerHolder)
		{
			_callerCancelEventHandlerHolder = callerCancelEventHandlerHolder;
		}

		bool InvokeDelegate()
		{
			return _callerCancelEventHandlerHolder.InvokeCallback();
		}

		public CancelEventHandler GetCancelEventHandler()
		{
			return InvokeDelegate;
		}
	}
}
