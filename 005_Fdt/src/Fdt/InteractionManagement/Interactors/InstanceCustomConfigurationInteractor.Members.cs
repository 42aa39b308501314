/*
 * Adds two Begin/End pairs to this partial interactor, for reading all data info and for enabling
 * parameters. Each Begin creates an AsyncCallInteractor carrying the caller's callback and state,
 * starts the wrapped Begin through it, and returns the interactor as the IAsyncResult. Each End
 * recovers that interactor with CheckAsyncResult, ends the wrapped call, and disposes it.
 */
using System;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.DataAccess;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
	/// <summary>
	/// The ICustomConfiguration members of the instance custom configuration wrapper, the half of the
	/// partial class this repository does not hold.
	/// </summary>
	internal partial class InstanceCustomConfigurationInteractor
	{
		public IAsyncResult BeginGetAllDataInfo(AsyncCallback callback, object asyncState)
		{
			var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
			// The argument-free BeginXyzA overload is used here, so only the interactor's
			// completion handler and a null state reach the wrapped object.
			asyncCallInteractor.BeginXyzA(WrappedObject.BeginGetAllDataInfo, callback, asyncState);
			return asyncCallInteractor;
		}

		public DataInfo EndGetAllDataInfo(IAsyncResult asyncResult)
		{
			var asyncCallInteractor = CheckAsyncResult(asyncResult);
			DataInfo result = asyncCallInteractor.EndXyz(WrappedObject.EndGetAllDataInfo);
			asyncCallInteractor.Dispose();
			return result;
		}

		public IAsyncResult BeginEnableParameters(FdtList<IdReference> accessibleDataItemIds, AsyncCallback callback, object asyncState)
		{
			var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
			// The id list passes through CheckArgument inside the logged call before the wrapped
			// object receives it, and it is also logged as the call's argument.
			asyncCallInteractor.BeginXyzA(WrappedObject.BeginEnableParameters, accessibleDataItemIds, callback, asyncState);
			return asyncCallInteractor;
		}

		/// <summary>
		/// No result is returned, so the non-generic EndXyz is used and logs the end without a
		/// value.
		/// </summary>
		public void EndEnableParameters(IAsyncResult asyncResult)
		{
			var asyncCallInteractor = CheckAsyncResult(asyncResult);
			asyncCallInteractor.EndXyz(WrappedObject.EndEnableParameters);
			asyncCallInteractor.Dispose();
		}
	}
}
