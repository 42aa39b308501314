namespace Fdt.InteractionManagement.Interactors {
	using System;
	using Fdt.Dtm.Functions;
	using Fdt.InteractionManagement.Interactors.MethodInteractors;

	/// <summary>
	/// Interactor class for the interface <see cref="IFunction">IFunction</see>.
	/// </summary>
	internal class FunctionInteractor : Interactor<IFunction>, IFunction {

		#region IFunction members

		/// <summary>Notifies that the Function information has changed. </summary>
		public event FunctionsChangedEventHandler FunctionsChanged;


		/// <summary>Provides access to the function collection of the DTM instance level. </summary>
		public FunctionInfo FunctionInfo {
			// Like the other properties, this read goes through a property interactor, keyed by
			// the property name.
			get {
				IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
				return propertyInteractor.PropertyGet("FunctionInfo", () => WrappedObject.FunctionInfo);
			}
		}

		#endregion

		/// <summary>
		/// Only one driver event exists here; it is re-raised by InvokeFunctionsChanged.
		/// </summary>
		protected override void AddEventHandlers() {
			//add the needed event handlers at the WrappedObject and let invoke the Invoke methods to invoke the according event at the client.
			WrappedObject.FunctionsChanged += InvokeFunctionsChanged;
		}

		/// <summary>
		/// Mirror of AddEventHandlers; keep the two in step.
		/// </summary>
		protected override void RemoveEventHandlers() {
			//remove the event handlers at the WrappedObject.
			WrappedObject.FunctionsChanged -= InvokeFunctionsChanged;
		}

		/// <summary>
		/// The system tag and function info are forwarded in the order the client event expects
		/// them.
		/// </summary>
		private void InvokeFunctionsChanged(Guid dtmSystemTag, FunctionInfo functions) {
			IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
			eventInteractor.EventInvoke(nameof(this.FunctionsChanged), this.FunctionsChanged, dtmSystemTag, functions);
		}
	}
}
