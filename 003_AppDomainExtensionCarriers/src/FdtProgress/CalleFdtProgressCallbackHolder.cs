/*
 * Two holders, plain and generic over T, that turn each progress report into a ParameterCarrier
 * copy and pass it to the matching caller-side holder. The asyncState argument of the incoming
 * callback is not forwarded. The caller-side holder supplies the state it stored at construction
 * instead.
 */
using Fdt;

namespace AppDomainExtension.Carriers.FdtProgress
{
	internal class CalleFdtProgressCallbackHolder : CalleHolderBase
	{
		private readonly CallerFdtProgressCallbackHolder _originalDelegate;

		public CalleFdtProgressCallbackHolder(CallerFdtProgressCallbackHolder progressCallback) : base(progressCallback)
		{
			_originalDelegate = progressCallback;
		}

		void InvokeDelegate(ProgressInfo progressInfo, object asyncState)
		{
			_originalDelegate.InvokeCallback(Parameter.ParameterCarrierFactory.Create(progressInfo));
		}

		public ProgressCallback GetProgressCallback()
		{
			return InvokeDelegate;
		}
	}

	internal class CalleFdtProgressCallbackHolder<T> : CalleHolderBase
	{
		private readonly CallerFdtProgressCallbackHolder<T> _originalDelegate;

		public CalleFdtProgressCallbackHolder(CallerFdtProgressCallbackHolder<T> progressCallback)
			: base(progressCallback)
		{
			_originalDelegate = progressCallback;
		}

		/// <summary>
		/// Same flow as the plain holder. The factory picks the carrier for ProgressInfo&lt;T&gt;
		/// by its runtime type, as it does for any other value.
		/// </summary>
		void InvokeDelegate(ProgressInfo<T> progressInfo, object asyncState)
		{
			_originalDelegate.InvokeCallback(Parameter.ParameterCarrierFactory.Create(progressInfo));
		}

		public ProgressCallback<T> GetProgressCallback()
		{
			return InvokeDelegate;
		}
	}
}
