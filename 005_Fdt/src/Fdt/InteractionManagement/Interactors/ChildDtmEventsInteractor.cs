#pragma warning disable 1634, 1691

#region Using Directives

using System;
using Fdt.Dtm;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

#endregion

namespace Fdt.InteractionManagement.Interactors
{
	/// <summary>
	/// Provides an interactor which interacts <see cref="IChildDtmEvents">IChildDtmEvents</see>.
	/// </summary>
	
	internal class ChildDtmEventsInteractor : Interactor<IChildDtmEvents>, IChildDtmEvents
	{
		#region Methods

				#region Implementation of IChildDtmEvents

				/// <summary>
				/// Event triggered if the device implements an addressable communication protocol and the address is changed such that there is an impact on at least one address element or if the special address is changed.
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				/// <param name="protocolId"><see cref="System.Guid">Guid</see> that uniquely identifies a communication protocol.</param>
				
				public void AddressInfoChanged(Guid childDtmSystemTag, Guid protocolId)
				{
					// Every event is forwarded through a new synchronous call interactor, so the
					// call runs on this interactor's invocation thread and returns only after the
					// wrapped object has handled it.
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					callInteractor.MethodCall<Guid, Guid>(this.WrappedObject.AddressInfoChanged, childDtmSystemTag, protocolId);
				}

				/// <summary>
				/// Event triggered if in the scope of a functional feature the data which is addressed is changed.
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				/// <param name="protocolId"><see cref="System.Guid">Guid</see> that uniquely identifies a communication protocol.</param>
				/// <param name="changedNetworkDataItems">A list that consists of one or more <see cref="IdReference">IdReferences</see> that point to the changed data.</param>
				
				public void NetworkDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems)
				{
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					// The list is passed through unchanged; an empty list or null reaches the
					// wrapped object as given.
					callInteractor.MethodCall<Guid, Guid, FdtList<IdReference>>(this.WrappedObject.NetworkDataInfoChanged, childDtmSystemTag, protocolId, changedNetworkDataItems);
				}

				/// <summary>
				/// Event triggered if the definition of the I/O signals are changed.
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				/// <param name="protocolId"><see cref="System.Guid">Guid</see> that uniquely identifies a communication protocol.</param>
				/// <param name="changedIOSignalInfos">A list that consists of one or more <see cref="IdReference">IdReferences</see> that point to the changed I/O signals.</param>
				
				public void ProcessDataInfoChanged(Guid childDtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos)
				{
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					callInteractor.MethodCall<Guid, Guid, FdtList<IdReference>>(this.WrappedObject.ProcessDataInfoChanged, childDtmSystemTag, protocolId, changedIOSignalInfos);
				}

				/// <summary>
				/// Event triggered if elements of the instance data change.
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				/// <param name="changedAccessbileData">A list that consists of one or more <see cref="IdReference">IdReferences</see> that point to the changed instance data items.</param>
				
				public void InstanceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
				{
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					callInteractor.MethodCall<Guid, FdtList<IdReference>>(this.WrappedObject.InstanceDataInfoChanged, childDtmSystemTag, changedAccessbileData);
				}

				/// <summary>
				/// Event triggered if elements of the device data change.
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				/// <param name="changedAccessbileData">A list that consists of one or more <see cref="IdReference">IdReferences</see> that point to the changed device data items.</param>
				
				public void DeviceDataInfoChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
				{
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					callInteractor.MethodCall<Guid, FdtList<IdReference>>(this.WrappedObject.DeviceDataInfoChanged, childDtmSystemTag, changedAccessbileData);
				}

				/// <summary>
				/// Event triggered if a network of the data is changed and the order in the lists of identifications and the lists of signal addressing elements are interpreted incorrectly.
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				
				public void GeneralChildDataChanged(Guid childDtmSystemTag)
				{
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					// Only the system tag is forwarded; receivers must re-read all child data
					// themselves.
					callInteractor.MethodCall<Guid>(this.WrappedObject.GeneralChildDataChanged, childDtmSystemTag);
				}

				/// <summary>
				/// Event triggered if one or more instance data elements of a child DTM change, because either the value changes or a firm instance data element changes its property "changeable".
				/// </summary>
				/// <param name="childDtmSystemTag"><see cref="System.Guid">Guid</see> that reflects a unique ID for each instance of the <see cref="IDtm">IDtm</see> of the device.</param>
				/// <param name="changedAccessbileData">A list that consists of one or more <see cref="IdReference">IdReferences</see> that point to the changed instance data items.</param>
				
				public void InstanceDataValueChanged(Guid childDtmSystemTag, FdtList<IdReference> changedAccessbileData)
				{
					ISynchronousCallInteractor callInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
					callInteractor.MethodCall<Guid, FdtList<IdReference>>(this.WrappedObject.InstanceDataValueChanged, childDtmSystemTag, changedAccessbileData);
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
