/*
 * Wraps an IComparison object, sending its two begin/cancel/end comparison sequences through
 * asynchronous call interactors from the InfrastructureService. Each Begin method returns the call
 * interactor itself as the IAsyncResult. The Cancel and End methods take that object back, check
 * it with CheckAsyncResult, which rejects null and anything not implementing IAsyncCallInteractor,
 * and pass the wrapped method to it as a delegate. The End methods dispose the interactor after
 * reading the result. No events exist, so the handler hooks are empty.
 */
using Fdt.Dtm;
using Fdt.Dtm.Comparison;
using Fdt.Frame.Storage;

namespace Fdt.InteractionManagement.Interactors
{
	internal class ComparisonInteractor : Interactor<IComparison>, IComparison
	{
		/// <inheritdoc />
		public System.IAsyncResult BeginDeviceDataCompare(ProgressCallback progress, System.AsyncCallback callback, object asyncState)
		{
			var asyncCall = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			// Progress, callback and state go both to the interactor's creation and to the wrapped
			// Begin call.
			asyncCall.BeginXyzPa(WrappedObject.BeginDeviceDataCompare, progress, callback, asyncState);
			return asyncCall;
		}

		/// <inheritdoc />
		public System.IAsyncResult BeginInstanceDataCompare(IDataset datasetToCompare, ProgressCallback progress, System.AsyncCallback callback, object asyncState)
		{
			var asyncCall = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			asyncCall.BeginXyzPa(WrappedObject.BeginInstanceDataCompare, datasetToCompare, progress, callback, asyncState);
			return asyncCall;
		}

		/// <inheritdoc />
		public void CancelDeviceDataCompare(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			asyncCall.CancelXyz(WrappedObject.CancelDeviceDataCompare);
		}

		/// <inheritdoc />
		public void CancelInstanceDataCompare(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			asyncCall.CancelXyz(WrappedObject.CancelInstanceDataCompare);
		}

		/// <inheritdoc />
		public ComparisonResult EndDeviceDataCompare(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			// The result is held in a local so that Dispose can run before it is returned.
			var result = asyncCall.EndXyz(WrappedObject.EndDeviceDataCompare);
			asyncCall.Dispose();
			return result;
		}

		/// <inheritdoc />
		public ComparisonResult EndInstanceDataCompare(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			var result = asyncCall.EndXyz(WrappedObject.EndInstanceDataCompare);
			asyncCall.Dispose();
			return result;
		}

		/// <inheritdoc />
		protected override void AddEventHandlers()
		{
		}

		/// <inheritdoc />
		protected override void RemoveEventHandlers()
		{
		}
	}
}
