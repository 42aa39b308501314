/*
 * Implements IAsyncResult on the caller side around a remote Calle result carrier and the caller's
 * state object. SetCompleted is the only member that changes its status. It records
 * CompletedSynchronously, sets IsCompleted and signals the manual-reset wait handle, which then
 * stays signalled.
 */
using System;
using System.Threading;

namespace AppDomainExtension.Carriers.AsyncResult
{
	internal class CallerAsyncResultCarrier : IAsyncResult
	{
		private readonly CalleAsyncResultCarrier _asyncResultCarrier;
		private readonly object _asyncState;
		private readonly ManualResetEvent _waitHandle;
		private bool _completedSynchronously;
		private bool _isCompleted;

		public CallerAsyncResultCarrier(CalleAsyncResultCarrier asyncResultCarrier, object asyncState)
		{
			_asyncResultCarrier = asyncResultCarrier;
			_isCompleted = false;
			_asyncState = asyncState;
			_completedSynchronously = false;
			_waitHandle = new ManualResetEvent(false);
		}

		/// <summary>
		/// The finalizer disconnects the remote carrier, whose lease never expires, once this
		/// result is collected.
		/// </summary>
		~CallerAsyncResultCarrier()
		{
			try
			{
				_asyncResultCarrier.Disconnect();
			}
			catch (AppDomainUnloadedException)
			{
				// The callee domain is already gone, so nothing is left registered there.
			}
		}

		public bool IsCompleted
		{
			get { return _isCompleted; }
		}

		public WaitHandle AsyncWaitHandle
		{
			get { return _waitHandle; }
		}

		public object AsyncState
		{
			get { return _asyncState; }
		}

		public bool CompletedSynchronously
		{
			get { return _completedSynchronously; }
		}

		public CalleAsyncResultCarrier GetCalleAsyncResultCarrier()
		{
			return _asyncResultCarrier;
		}

		/// <summary>
		/// Both flags are set before the event is signalled, so a thread woken by the handle
		/// already sees them as completed.
		/// </summary>
		public void SetCompleted(bool completedSynchronously)
		{
			_completedSynchronously = completedSynchronously;
			_isCompleted = true;
			_waitHandle.Set();
		}
	}
}
