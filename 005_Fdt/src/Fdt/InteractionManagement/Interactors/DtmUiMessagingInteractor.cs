namespace Fdt.InteractionManagement.Interactors {
	using System;
	using System.Linq;
	using Fdt.Dtm;
	using Fdt.Frame.Storage;
	using Fdt.InteractionManagement.Interactors.MethodInteractors;

	/// <summary>
	/// Interactor class for the interface <see cref="IDtmUiMessaging">IDtmUiMessaging</see>.
	/// </summary>
	internal class DtmUiMessagingInteractor : Interactor<IDtmUiMessaging>, IDtmUiMessaging {

		#region IDtmUiMessaging members

		/// <summary>Occurs when the Transaction was started.</summary>
		public event TransactionStartedEventHandler TransactionStarted;

		/// <summary>Occurs when the Transaction was committed.</summary>
		public event TransactionCommittedEventHandler TransactionCommitted;

		/// <summary>Occurs when the Transaction was closed.</summary>
		public event TransactionClosedEventHandler TransactionClosed;

		/// <summary>Occurs when some event on DTM-level occured.</summary>
		public event DtmUiEventOccuredEventHandler DtmSpecificEventOccured;

		/// <summary>Gets the supported UI message types.</summary>
		public DtmMessageTypes UiMessageTypes {
			// The read goes through a property interactor rather than straight to the wrapped
			// object, so the shared infrastructure handles every property access; the name passed
			// in is the property's own name.
			get {
				IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
				return propertyInteractor.PropertyGet("UiMessageTypes", () => WrappedObject.UiMessageTypes);
			}
		}

		/// <summary>Request the DTM to do some communication task on behalf of FDT client</summary>
		/// <param name="requests">A list of requests to communicate with the devices</param>
		/// <param name="progress">Delegate for progress (if null, no progress will be reported)</param>
		/// <param name="callback">Delegate for completion callback (if null, no completion notification)</param>
		/// <param name="asyncState">Additional data to be sent to the completion routine (can be null)</param>
		/// <returns>The object will be of a type that is derived from IAsyncResult</returns>
		public IAsyncResult BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState) {
			// The progress type parameter fixes the result type, so the interactor can hand
			// FdtList<DtmResponseMessage> progress reports back to the caller.
			IAsyncCallInteractor asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor<FdtList<DtmResponseMessage>>(this, progress, callback, asyncState);
			// The interactor, not the wrapped object's IAsyncResult, goes back to the caller.
			// Cancel and End accept only this object.
			asyncCallInteractor.BeginXyzPga(WrappedObject.BeginSendMessages, requests, progress, callback, asyncState);
			return asyncCallInteractor;
		}

		/// <summary>Cancel the current communication task.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function calls</param>
		public void CancelSendMessages(IAsyncResult asyncResult) {
			// The caller's IAsyncResult must be one this interactor returned; CheckAsyncResult
			// resolves it to the call interactor that wraps the driver's own async result.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			asyncCallInteractor.CancelXyz(WrappedObject.CancelSendMessages);
		}

		/// <summary>Waits for the pending asynchronous operation to complete (if necessary), and then returns the results.</summary>
		/// <param name="asyncResult">An asyncresult that is returned by the asynchronous function calls</param>
		/// <returns>A list of response messages</returns>
		public FdtList<DtmResponseMessage> EndSendMessages(IAsyncResult asyncResult) {
			// Resolve the caller's handle before forwarding, because the wrapped End method needs
			// the driver's IAsyncResult, not the interactor.
			IAsyncCallInteractor asyncCallInteractor = CheckAsyncResult(asyncResult);
			FdtList<DtmResponseMessage> result = asyncCallInteractor.EndXyz(WrappedObject.EndSendMessages);
			// Dispose only after EndXyz returns a result. If EndXyz throws, this line is skipped
			// and the interactor is not disposed here.
			asyncCallInteractor.Dispose();
			return result;
		}

		#endregion

		/// <summary>
		/// Subscribe with the Invoke methods, so each driver event is re-raised from this
		/// interactor and not straight from the wrapped object.
		/// </summary>
		protected override void AddEventHandlers() {
			//add the needed event handlers at the WrappedObject and let invoke the Invoke methods to invoke the according event at the client.
			WrappedObject.TransactionStarted		+= InvokeTransactionStarted;
			WrappedObject.TransactionCommitted		+= InvokeTransactionCommitted;
			WrappedObject.TransactionClosed			+= InvokeTransactionClosed;
			WrappedObject.DtmSpecificEventOccured	+= InvokeDtmSpecificEventOccured;
		}

		/// <summary>
		/// Unsubscribe the same handlers added in AddEventHandlers; every += there needs a matching
		/// -= here.
		/// </summary>
		protected override void RemoveEventHandlers() {
			//remove the event handlers at the WrappedObject.
			WrappedObject.TransactionStarted		-= InvokeTransactionStarted;
			WrappedObject.TransactionCommitted		-= InvokeTransactionCommitted;
			WrappedObject.TransactionClosed			-= InvokeTransactionClosed;
			WrappedObject.DtmSpecificEventOccured	-= InvokeDtmSpecificEventOccured;
		}

		/// <summary>
		/// The event is passed by name with its current delegate, so a null delegate (no
		/// subscribers) reaches EventInvoke as it is.
		/// </summary>
		private void InvokeTransactionStarted() {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.TransactionStarted), this.TransactionStarted);
		}

		/// <summary>
		/// The changed-subset list is forwarded unchanged as the event argument.
		/// </summary>
		private void InvokeTransactionCommitted(FdtList<DataSubsetInfo> subsetsChanged) {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.TransactionCommitted), this.TransactionCommitted, subsetsChanged);
		}

		private void InvokeTransactionClosed() {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.TransactionClosed), this.TransactionClosed);
		}

		private void InvokeDtmSpecificEventOccured(FdtList<DtmEventMessage> eventMessages) {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.DtmSpecificEventOccured), this.DtmSpecificEventOccured, eventMessages);
		}
	}
}
