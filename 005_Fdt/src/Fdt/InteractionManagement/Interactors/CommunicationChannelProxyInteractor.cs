/*
 * Wraps a Frame communication channel proxy so that each of its four properties is read through a
 * property interactor from the infrastructure service rather than directly from the wrapped
 * object. Each getter hands the interactor the property's name and a lambda that reads the wrapped
 * object's value, and returns whatever the interactor returns. No events are forwarded, so the
 * event-handler hooks are empty.
 */
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Interactors;
using Fdt.Communication;
using Fdt.Frame;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling", Justification="This is due to the used framework.")]
	internal class CommunicationChannelProxyInteractor : Interactor<Frame.ICommunicationChannelProxy>, Frame.ICommunicationChannelProxy
	{
		#region Methods

				#region Implementation of ICommunicationChannel

				public Fdt.Communication.ICommunication Communication
				{
					get
					{
						// A fresh property interactor is created on every read, so no interactor
						// state carries over between two gets.
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						// The lambda defers the read of the wrapped object until the interactor
						// runs it; the name string must match the property being read.
						return propertyInteractor.PropertyGet<Fdt.Communication.ICommunication>("Communication", () => this.WrappedObject.Communication);
					}
				}

				public Fdt.Communication.ISubscription Subscription
				{
					get
					{
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						return propertyInteractor.PropertyGet<Fdt.Communication.ISubscription>("Subscription", () => this.WrappedObject.Subscription);
					}
				}

				public Fdt.Communication.IScanning Scanning
				{
					get
					{
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						return propertyInteractor.PropertyGet<Fdt.Communication.IScanning>("Scanning", () => this.WrappedObject.Scanning);
					}
				}

				public FdtList<BusCategory> SupportedProtocols
				{
					get
					{
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						// The list is returned as the interactor yields it.
						return propertyInteractor.PropertyGet<FdtList<BusCategory>>("SupportedProtocols", () => this.WrappedObject.SupportedProtocols);
					}
				}
				#endregion
				/// <summary>
				/// Adds the event handlers for all events implemented by the service specific interactor.
				/// </summary>
				protected override void AddEventHandlers()
				{
				}

				/// <summary>
				/// Removes the event handlers for all events implemented by the service specific interactor.
				/// </summary>
				protected override void RemoveEventHandlers()
				{
				}

		#endregion
	}
}
