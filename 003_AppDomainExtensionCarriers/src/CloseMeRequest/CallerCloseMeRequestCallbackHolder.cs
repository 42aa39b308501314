/*
 * Stores the original CloseMeRequestHandler in a by-reference holder. InvokeCallback simply runs
 * it, with no arguments and no result.
 */
using Fdt.Dtm.Ui;

namespace AppDomainExtension.Carriers.CloseMeRequest
{
	internal class CallerCloseMeRequestCallbackHolder : CallerHolderBase
	{
		private readonly CloseMeRequestHandler _closeMeRequestHandler;

		public CallerCloseMeRequestCallbackHolder(CloseMeRequestHandler asyncCallback)
		{
			_closeMeRequestHandler = asyncCallback;
		}

		public void InvokeCallback()
		{
			_closeMeRequestHandler();
		}
	}
}
