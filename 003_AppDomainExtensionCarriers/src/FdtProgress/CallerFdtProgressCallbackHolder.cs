/*
 * Caller-side holders that keep the original progress callback together with the asyncState given
 * at construction. InvokeCallback rebuilds the ProgressInfo from its carrier and calls the
 * callback with that stored state. Every report through one holder therefore carries the same
 * state object.
 */
using Fdt;
using AppDomainExtension.Carriers.Parameter;

namespace AppDomainExtension.Carriers.FdtProgress
{
	internal class CallerFdtProgressCallbackHolder : CallerHolderBase
	{
		private readonly ProgressCallback _progressCallback;
		private readonly object _asyncState;

		public CallerFdtProgressCallbackHolder(ProgressCallback progressCallback, object asyncState)
		{
			_progressCallback = progressCallback;
			_asyncState = asyncState;
		}

		public void InvokeCallback(ParameterCarrier<ProgressInfo> progressInfo)
		{
			_progressCallback(progressInfo.Get(), _asyncState);
		}
	}

	/// <summary>
	/// Generic counterpart for ProgressInfo&lt;T&gt;, with the same stored-state behaviour.
	/// </summary>
	internal class CallerFdtProgressCallbackHolder<T> : CallerHolderBase
	{
		private readonly ProgressCallback<T> _progressCallback;
		private readonly object _asyncState;

		public CallerFdtProgressCallbackHolder(ProgressCallback<T> progressCallback, object asyncState)
		{
			_progressCallback = progressCallback;
			_asyncState = asyncState;
		}

		public void InvokeCallback(ParameterCarrier<ProgressInfo<T>> progressInfo)
		{
			_progressCallback(progressInfo.Get(), _asyncState);
		}
	}
}
