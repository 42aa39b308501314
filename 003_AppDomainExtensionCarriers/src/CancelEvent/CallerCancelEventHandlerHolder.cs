/*
 * Keeps the original CancelEventHandler reachable by reference and returns its result to the Calle
 * side that calls InvokeCallback.
 */
using Fdt.Frame.Ui;

namespace AppDomainExtension.Carriers.CancelEvent
{
	internal class CallerCancelEventHandlerHolder : CallerHolderBase
	{
		private readonly CancelEventHandler _cancelEventHandler;

		public CallerCancelEventHandlerHolder(CancelEventHandler cancelEventHandler)
		{
			_cancelEventHandler = cancelEventHandler;
		}

		public bool InvokeCallback()
		{
			return _cancelEventHandler();
		}
	}
}
