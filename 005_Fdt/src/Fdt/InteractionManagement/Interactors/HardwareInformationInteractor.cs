namespace Fdt.InteractionManagement.Interactors {
	using System;
	using Fdt.Dtm;
	using Fdt.InteractionManagement.Interactors.MethodInteractors;

	/// <summary>
	/// Interactor class for the interface <see cref="IHardwareInformation">IHardwareInformation</see>.
	/// </summary>
	internal class HardwareInformationInteractor : Interactor<IHardwareInformation>, IHardwareInformation {

		#region IHardwareInformation members

		/// <summary>Start a hardware scan for devices.</summary>
		/// <param name="protocolId">If empty than all protocol types will be  scanned.</param>
		/// <param name="progress">Delegate for progress (if null, no progress will be reported)</param>
		/// <param name="callback">Delegate for completion callback (if null, no completion notification)</param>
		/// <param name="asyncState">Additional data to be sent to the completion routine (can be null)</param>
		/// <returns>The object will be of a type derived from IAsyncResult</returns>
		public IAsyncResult BeginHardwareScan(Guid protocolId, ProgressCallback progress, AsyncCallback callback, object asyncState) {
			// There is no progress result type here, so the non-generic interactor factory is
			// used.
			IAsyncCallInteractor asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			// protocolId goes to the driver unchanged. The summary says an empty id scans all
			// protocol types, but that choice belongs to the driver.
			asyncCallInteractor.BeginXyzPa(WrappedObject.BeginHardwareScan, protocolId, progress, callback, asyncState);
			return asyncCallInteractor;
		}

		/// <summary>Sends a cancel for scanning a hardware scan for devices.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function calls</param>
		public void CancelHardwareScan(IAsyncResult asyncResult) {
			// CheckAsyncResult maps the caller's handle back to the call interactor returned by
			// BeginHardwareScan.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			asyncCallInteractor.CancelXyz(WrappedObject.CancelHardwareScan);
		}

		/// <summary>Wait for the finish of the asynchronous call.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		/// <returns>The results of the Device scan.</returns>
		public DeviceScanInfo EndHardwareScan(IAsyncResult asyncResult) {
			// The result comes from the driver's EndHardwareScan through the same interactor.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			DeviceScanInfo result = asyncCallInteractor.EndXyz(WrappedObject.EndHardwareScan);
			// Dispose only after a result is returned; if EndXyz throws, this line does not run.
			asyncCallInteractor.Dispose();
			return result;
		}

		#endregion

		/// <summary>
		/// IHardwareInformation exposes no events, so there is nothing to forward.
		/// </summary>
		protected override void AddEventHandlers() {
			//Not needed.
		}

		/// <summary>
		/// Nothing was subscribed, so there is nothing to remove.
		/// </summary>
		protected override void RemoveEventHandlers() {
			//Not needed.
		}
	}
}
