/*
 * Holds the original AsyncCallback and hands it the caller-side IAsyncResult once two pieces
 * exist: the completion notice from InvokeCallback and the result carrier from SetAsyncResult.
 * Whichever arrives first is stored under the lock. The second marks the carrier complete and runs
 * the callback.
 */
using System;
using System.Threading;
using AppDomainExtension.Carriers.AsyncResult;

namespace AppDomainExtension.Carriers.AsyncCallback
{
	internal class CallerAsyncCallbackHolder : CallerHolderBase
	{
		private readonly System.AsyncCallback _asyncCallback;
		private bool _alreadyCompleted;
		private CallerAsyncResultCarrier _asyncResult;
		private bool _completedSynchronously;
		private bool _isReady;
		private readonly object _lock = new object();

		public CallerAsyncCallbackHolder(System.AsyncCallback asyncCallback)
		{
			_asyncCallback = asyncCallback;
		}

		public void InvokeCallback(bool completedSynchronously)
		{
			lock (_lock)
			{
				if (_isReady)
				{
					_asyncResult.SetCompleted(completedSynchronously);
					_asyncCallback(_asyncResult);
				}
				else
				{
					_alreadyCompleted = true;
					_completedSynchronously = completedSynchronously;
				}
			}
		}

		public void SetAsyncResult(CallerAsyncResultCarrier resultCarrier)
		{
			lock (_lock)
			{
				_asyncResult = resultCarrier;
				_isReady = true;
				if (_alreadyCompleted)
				{
					_asyncResult.SetCompleted(_completedSynchronously);
					// Here the callback is queued to the thread pool instead of being called
					// directly, so SetAsyncResult does not wait for the user callback to finish.
					ThreadPool.QueueUserWorkItem(delegate { _asyncCallback(_asyncResult); });
				}
			}
		}
	}
}
