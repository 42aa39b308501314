/*
 * Gives top-level interactors one-time disposal. The overridable Dispose hook runs first; even if
 * it throws, the job handler reference is released and created interactors are terminated.
 */
using System;

namespace Fdt.InteractionManagement.Interactors
{
	internal abstract class RootInteractor<T> : Interactor<T>, IDisposable where T : class
	{
		private bool _disposed;

		void IDisposable.Dispose()
		{
			// Once _disposed is set, any later Dispose call does nothing.
			if (!_disposed)
			{
				try
				{
					Dispose();
				}
				finally
				{
					ReleaseInvokeJobHandler();
					Terminate();
					_disposed = true;
				}
			}
		}

		protected virtual void Dispose()
		{
			// nothing to do because clients might not specify a disposer
		}

		private void ReleaseInvokeJobHandler()
		{
			InfrastructureService.InvokeJobHandler.DecrementReferenceCounter();
		}
	}
}
