/*
 * Wraps an IApplicationSpecificActions object so that its property read, its method call and its
 * change event all pass through interactors created per call by the shared InfrastructureService,
 * rather than reaching the wrapped object directly. The event handler is attached in
 * AddEventHandlers, which Initialize runs, and detached in RemoveEventHandlers, which Terminate
 * runs before terminating child interactors.
 */
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

namespace Fdt.InteractionManagement.Interactors
{
	internal class ApplicationSpecificActionsInteractor : Interactor<IApplicationSpecificActions>, IApplicationSpecificActions
	{
		#region Deklaration of events
		public event ApplicationSpecificActionHandler ApplicationSpecificActionItemSetChanged;
		#endregion

		public FdtList<ApplicationSpecificActionItem> ApplicationSpecificActionItemSet
		{
			get
			{
				var propertyCall = InfrastructureService.CreatePropertyInteractor(this);
				// The getter only hands the property interactor the property name and a delegate
				// that reads WrappedObject.
				return propertyCall.PropertyGet("ApplicationSpecificActionItemSet", delegate
				{
					return WrappedObject.ApplicationSpecificActionItemSet;
				});
			}
		}

		public void InvokeApplicationSpecificAction(int actionId)
		{
			var method = InfrastructureService.CreateSynchronousCallInteractor(this);
			method.MethodCall(WrappedObject.InvokeApplicationSpecificAction, actionId);
		}

		protected override void AddEventHandlers()
		{
			WrappedObject.ApplicationSpecificActionItemSetChanged += InvokeApplicationSpecificActionItemSetChanged;
		}

		protected override void RemoveEventHandlers()
		{
			WrappedObject.ApplicationSpecificActionItemSetChanged -= InvokeApplicationSpecificActionItemSetChanged;
		}

		#region EventPublisher
		/// <summary>
		/// Forwards a change raised by the wrapped object to this wrapper's own subscribers through
		/// an event interactor, passing the event's current delegate, which is null when nobody has
		/// subscribed.
		/// </summary>
		private void InvokeApplicationSpecificActionItemSetChanged(FdtList<ApplicationSpecificActionItem> newActionItemSet)
		{
			var eventCall = InfrastructureService.CreateEventInteractor(this);
			eventCall.EventInvoke("ApplicationSpecificActionItemSetChanged", ApplicationSpecificActionItemSetChanged, newActionItemSet);
		}
		#endregion


	}
}
