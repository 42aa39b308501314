#pragma warning disable 1634, 1691

#region Using Directives

using Fdt.Communication;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

#endregion

namespace Fdt.InteractionManagement.Interactors
{
	/// <summary>
	/// Provides an interactor which interacts <see cref="ICommunicationChannel">ICommunicationChannel</see>.
	/// </summary>
	
	internal class CommunicationChannelInteractor : Interactor<ICommunicationChannel>, ICommunicationChannel
	{
		#region Methods

				#region Implementation of ICommunicationChannel

				/// <summary>
				/// Gets a value indicating if the subnetwork provides the ability to send and/or receive messages.
				/// <para><seealso cref="Communication">Communication</seealso> usually represents a physical subnetwork (e.g. an HART modem, a Profibus line) via which data can be exchanged with one or even more devices. The actual protocol handling will be carried out by the protocol specific interactors which will be created by the protocol specific <see cref="CommunicationChannel">CommunicationChannel</see>.</para>
				/// </summary>
				
				public Fdt.Communication.ICommunication Communication {
					get {
						// Every read goes through a new property interactor so the getter runs on
						// the invocation thread. The string name must match the property name
						// because it labels the call.
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						return propertyInteractor.PropertyGet<Fdt.Communication.ICommunication>("Communication", () => this.WrappedObject.Communication);
					}
				}


				/// <summary>
				/// Gets the subscription functionality of the system implemented by the Host application.
				/// <para>This property enables the descriptive bus communication interactor to subscribe to device communication data, e.g. process data, alarms and notifications.</para>
				/// </summary>
				
				public Fdt.Communication.ISubscription Subscription {
					get {
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						return propertyInteractor.PropertyGet<Fdt.Communication.ISubscription>("Subscription", () => this.WrappedObject.Subscription);
					}
				}


				/// <summary>
				/// Gets a special feature of this descriptive communication channel interactor which enables the ability to scan for addressable participants on the bus.
				/// </summary>
				
				public Fdt.Communication.IScanning Scanning {
					get {
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						return propertyInteractor.PropertyGet<Fdt.Communication.IScanning>("Scanning", () => this.WrappedObject.Scanning);
					}
				}


				/// <summary>
				/// Gets special feature of the communication channel which is used for optional subscriptions to topology scan specific events emitted by the subnetwork.
				/// <para>In contrast to the <see cref="Scanning">Scanning</see> feature the Frame calls only the method <see cref="ISubTopology">ISubTopology</see>.<see cref="ISubTopology.StartSubTopologyScan">StartSubTopologyScan</see> to launch a topology scan. It is up to the Interaction Manager or the descriptive interactor to distribute the scan results to relevant parties.</para>
				/// </summary>
				
				public Fdt.Communication.ISubTopology SubTopology {
					get {
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						// The returned object is passed back as the wrapped object returns it, so
						// later calls on it go directly to that object, not through this
						// interactor.
						return propertyInteractor.PropertyGet<Fdt.Communication.ISubTopology>("SubTopology", () => this.WrappedObject.SubTopology);
					}
				}


				/// <summary>
				/// Gets a list describing possible subnetwork types this descriptive communication channel interactor can control.
				/// </summary>
				
				public FdtList<BusCategory> SupportedProtocols
				{
					get
					{
						IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
						// Each read fetches the list again from the wrapped object.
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
