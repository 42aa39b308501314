/*
 * Extends the DTM UI function wrapper with the command execution sequence of ICommandFunction,
 * routing Begin, Cancel and End through asynchronous call interactors, just like the inherited
 * init and close calls.
 */
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

namespace Fdt.InteractionManagement.Interactors
{
	internal class DtmUiCommandFunctionInteractor : DtmUiFunctionInteractor, ICommandFunction
	{
		#region Methods
		public System.IAsyncResult BeginExecute(int functionId, FdtList<FunctionArgument> parameters, ProgressCallback progress, System.AsyncCallback callback, object asyncState)
		{
			var asyncCall = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			// WrappedObject is typed as IDtmUiFunction, so it is cast here; if the wrapped object
			// does not implement ICommandFunction, the cast throws InvalidCastException.
			asyncCall.BeginXyzPa(((ICommandFunction)WrappedObject).BeginExecute, functionId, parameters, progress, callback, asyncState);
			return asyncCall;
		}

		public void CancelExecute(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			asyncCall.CancelXyz(((ICommandFunction)WrappedObject).CancelExecute);
		}

		public FunctionResult EndExecute(System.IAsyncResult asyncResult)
		{
			var asyncCall = CheckAsyncResult(asyncResult);
			var result = asyncCall.EndXyz(((ICommandFunction)WrappedObject).EndExecute);
			asyncCall.Dispose();
			return result;
		}
		#endregion
	}
}
