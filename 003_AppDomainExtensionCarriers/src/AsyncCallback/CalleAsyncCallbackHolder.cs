/*
 * Provides a System.AsyncCallback that forwards completion to a caller-side holder, but only after
 * SetReady has been called. A completion that arrives earlier is recorded under the lock and
 * replayed by SetReady, so an early completion is not lost.
 */
using System;

namespace AppDomainExtension.Carriers.AsyncCallback
{
	internal class CalleAsyncCallbackHolder : CalleHolderBase
	{
		private readonly CallerAsyncCallbackHolder _originalDelegate;
		private bool _alreadyCompleted;
		private bool _completedSynchronously;
		private bool _isReady;
		private readonly object _lock = new object();

		public CalleAsyncCallbackHolder(CallerAsyncCallbackHolder callerAsyncCallbackHolder) : base(callerAsyncCallbackHolder)
		{
			_originalDelegate = callerAsyncCallbackHolder;
			_isReady = false;
			_alreadyCompleted = false;
			_completedSynchronously = false;
		}

		/// <summary>
		/// This runs on whichever thread completes the operation. The lock makes the ready check
		/// and the recording of the completion a single step relative to SetReady.
		/// </summary>
		void InvokeDelegate(IAsyncResult ar)
		{
			lock (_lock)
			{
				if (_isReady)
				{
					_originalDelegate.InvokeCallback(ar.CompletedSynchronously);
				}
				else
				{
					_alreadyCompleted = true;
					_completedSynchronously = ar.CompletedSynchronously;
				}
			}
		}

		public System.AsyncCallback GetAsyncCallback()
		{
			return InvokeDelegate;
		}

		public void SetReady()
		{
			lock (_lock)
			{
				_isReady = true;
				if (_alreadyCompleted)
				{
					_originalDelegate.InvokeCallback(_completedSynchronously);
				}
			}
		}
	}
}
