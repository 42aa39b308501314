namespace Fdt.InteractionManagement.Interactors {
	using System;
	using Fdt.Dtm;
	using Fdt.Dtm.DataAccess;
	using Fdt.InteractionManagement.Interactors.MethodInteractors;

	/// <summary>
	/// Interactor class for the interface <see cref="IInstanceData">IInstanceData</see>.
	/// </summary>
	internal class InstanceDataInteractor : Interactor<IInstanceData>, IInstanceData, IData {

		#region IInstanceData members

		/// <summary>Occurs when the Information about data modification has changed.</summary>
		public event ModifiedInDtmChangedEventHandler ModifiedInDtmChanged;

		/// <summary>Occurs when the Information about the data info [elementname, value is saved) has changed.</summary>
		public event DataInfoChangedEventHandler DataInfoChanged;

		/// <summary>Occurs when the Process Data information has changed.  [elementname, value is saved]</summary>
		public event DataInfoChangedEventHandler DataValueChanged;

		/// <summary>Provides information if the data were modified</summary>
		public ModificationInDtm ModifiedInDtm {
			// The property read goes through the interactor under the name "ModifiedInDtm".
			get {
				IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
				return propertyInteractor.PropertyGet("ModifiedInDtm", () => WrappedObject.ModifiedInDtm);
			}
		}

		/// <summary>Get device data structure with parameter descriptions, etc.</summary>
		/// <param name="progress">Delegate for progress (if null, no progress will be reported)</param>
		/// <param name="callback">Delegate for completion callback (if null, no completion notification)</param>
		/// <param name="asyncState">Additional data to be sent to the completion routine (can be null)</param>
		/// <returns>The object will be of a type that is derived from IAsyncResult</returns>
		public IAsyncResult BeginGetDataInfo(ProgressCallback progress, AsyncCallback callback, object asyncState) {
			// Data-info calls go through the wrapped object cast to IData; the class implements
			// IData as well as IInstanceData.
			IAsyncCallInteractor asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			// No request argument exists here, so the BeginXyzPa overload is used with only
			// progress, callback and state.
			asyncCallInteractor.BeginXyzPa(((IData)WrappedObject).BeginGetDataInfo, progress, callback, asyncState);
			return asyncCallInteractor;
		}

		/// <summary>Cancel the current communication task.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		public void CancelGetDataInfo(IAsyncResult asyncResult) {
			// The handle must come from BeginGetDataInfo on this interactor; CheckAsyncResult
			// resolves it.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			asyncCallInteractor.CancelXyz(((IData)WrappedObject).CancelGetDataInfo);
		}

		/// <summary>Waits for the pending asynchronous operation to complete (if necessary), and then returns the results.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		/// <returns>The new device data structure with parameter descriptions, etc.</returns>
		public DataInfo EndGetDataInfo(IAsyncResult asyncResult) {
			// The driver's EndGetDataInfo is called through the IData cast, matching the Begin
			// call.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			DataInfo result = asyncCallInteractor.EndXyz(((IData)WrappedObject).EndGetDataInfo);
			// Dispose follows a successful End only; an exception from EndXyz skips it.
			asyncCallInteractor.Dispose();
			return result;
		}

		/// <summary>Reading parameter values from the DTM.</summary>
		/// <param name="readRequests">An incoming list of ParameterRequest structures</param>
		/// <param name="progress">Delegate for progress (if null, no progress will be reported)</param>
		/// <param name="callback">Delegate for completion callback (if null, no completion notification)</param>
		/// <param name="asyncState">Additional data to be sent to the completion routine (can be null)</param>
		/// <returns>The object will be of a type that is derived from IAsyncResult</returns>
		public IAsyncResult BeginRead(FdtList<ReadRequest> readRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState) {
			// Here the progress type is not named as it is in BeginSendMessages; it is left to
			// type inference from the progress argument.
			IAsyncCallInteractor asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			// The read requests are forwarded unchanged.
			asyncCallInteractor.BeginXyzPga(((IData)WrappedObject).BeginRead, readRequests, progress, callback, asyncState);
			return asyncCallInteractor;
		}

		/// <summary>Cancel the current communication task.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		public void CancelRead(IAsyncResult asyncResult) {
			// Cancel needs the same handle that BeginRead returned.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			asyncCallInteractor.CancelXyz(((IData)WrappedObject).CancelRead);
		}

		/// <summary>Waits for the pending asynchronous operation to complete (if necessary), and then returns the results.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		/// <returns>A list of ParameterResponse</returns>
		public FdtList<ResponseInfo> EndRead(IAsyncResult asyncResult) {
			// Resolve the handle, then let the driver's EndRead produce the response list.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			FdtList<ResponseInfo> result = asyncCallInteractor.EndXyz(((IData)WrappedObject).EndRead);
			// Dispose only after the result is obtained.
			asyncCallInteractor.Dispose();
			return result;
		}

		/// <summary>Writing parameter values to the DTM.</summary>
		/// <param name="writeRequests">An incoming list of ParameterRequest structures</param>
		/// <param name="progress">Delegate for progress (if null, no progress will be reported)</param>
		/// <param name="callback">Delegate for completion callback (if null, no completion notification)</param>
		/// <param name="asyncState">Additional data to be sent to the completion routine (can be null)</param>
		/// <returns>The object will be of a type that is derived from IAsyncResult</returns>
		public IAsyncResult BeginWrite(FdtList<WriteRequest> writeRequests, ProgressCallback<FdtList<ResponseInfo>> progress, AsyncCallback callback, object asyncState) {
			// Built the same way as BeginRead, with the write requests forwarded unchanged.
			IAsyncCallInteractor asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
			asyncCallInteractor.BeginXyzPga(((IData)WrappedObject).BeginWrite, writeRequests, progress, callback, asyncState);
			return asyncCallInteractor;
		}

		/// <summary>Cancel the current communication task.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		public void CancelWrite(IAsyncResult asyncResult) {
			// Cancel needs the same handle that BeginWrite returned.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			asyncCallInteractor.CancelXyz(((IData)WrappedObject).CancelWrite);
		}

		/// <summary>Waits for the pending asynchronous operation to complete (if necessary), and then returns the results.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function call</param>
		/// <returns>A list of ParameterResponse</returns>
		public FdtList<ResponseInfo> EndWrite(IAsyncResult asyncResult) {
			// Resolve the handle first; the driver's EndWrite gets the wrapped result.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			FdtList<ResponseInfo> result = asyncCallInteractor.EndXyz(((IData)WrappedObject).EndWrite);
			// Dispose only after EndXyz returns.
			asyncCallInteractor.Dispose();
			return result;
		}

		#endregion

		/// <summary>
		/// DataInfoChanged is reached through the IData cast, while the other two events are
		/// subscribed on IInstanceData directly.
		/// </summary>
		protected override void AddEventHandlers() {
			//add the needed event handlers at the WrappedObject and let invoke the Invoke methods to invoke the according event at the client.
			WrappedObject.ModifiedInDtmChanged		+= InvokeModifiedInDtmChanged;
			((IData)WrappedObject).DataInfoChanged	+= InvokeDataInfoChanged;
			WrappedObject.DataValueChanged			+= InvokeDataValueChanged;
		}

		/// <summary>
		/// Remove through the same casts used when subscribing, so the same events are
		/// unsubscribed.
		/// </summary>
		protected override void RemoveEventHandlers() {
			//remove the event handlers at the WrappedObject.
			WrappedObject.ModifiedInDtmChanged		-= InvokeModifiedInDtmChanged;
			((IData)WrappedObject).DataInfoChanged	-= InvokeDataInfoChanged;
			WrappedObject.DataValueChanged			-= InvokeDataValueChanged;
		}

		/// <summary>
		/// The system tag and flag are forwarded unchanged to the client event.
		/// </summary>
		private void InvokeModifiedInDtmChanged(Guid dtmSystemTag, bool modifiedInDtm) {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.ModifiedInDtmChanged), this.ModifiedInDtmChanged, dtmSystemTag, modifiedInDtm);
		}

		/// <summary>
		/// DataInfoChanged and DataValueChanged share one handler type but are separate events;
		/// keep each forwarder bound to its own event.
		/// </summary>
		private void InvokeDataInfoChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData) {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.DataInfoChanged), this.DataInfoChanged, dtmSystemTag, changedAccessbileData);
		}

		/// <summary>
		/// Forwarded under the name "DataValueChanged", distinct from DataInfoChanged even though
		/// the arguments have the same shape.
		/// </summary>
		private void InvokeDataValueChanged(Guid dtmSystemTag, FdtList<IdReference> changedAccessbileData) {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.DataValueChanged), this.DataValueChanged, dtmSystemTag, changedAccessbileData);
		}
	}
}
