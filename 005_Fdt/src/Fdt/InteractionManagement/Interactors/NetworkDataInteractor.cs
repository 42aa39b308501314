/*
 * Exposes INetworkData by forwarding every property access, method call and event of the wrapped
 * object through interactors obtained from InfrastructureService. The getter and setter use a
 * property interactor keyed by the property name. The four methods use a synchronous call
 * interactor that receives a lambda plus the arguments. Events from the wrapped object are caught
 * by private handlers and raised again on this class's own events through an event interactor.
 * Those handlers are attached and detached only in the AddEventHandlers and RemoveEventHandlers
 * overrides, which must stay mirror images.
 */
using System;
using System.Runtime.InteropServices;
using Fdt.ClrExtension.Container;
using Fdt.Dtm.Network;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors {
    [InternalComponent]
   internal class NetworkDataInteractor : Interactor<INetworkData>, INetworkData {

      #region Public properties

      #region ActiveProtocols
      /// <summary>
      /// The name handed to PropertyGet and PropertySet is a string literal, not nameof, so
      /// renaming this property means changing both strings as well.
      /// </summary>
      public FdtList<BusCategory> ActiveProtocols {
         get {
            var interactor = InfrastructureService.CreatePropertyInteractor(this);
            return interactor.PropertyGet("ActiveProtocols", () => WrappedObject.ActiveProtocols);
         }
         set {
            var interactor = InfrastructureService.CreatePropertyInteractor(this);
            // The lambda assigns the newValue it is given rather than capturing value, so the
            // wrapped property receives whatever PropertySet passes in, and is assigned only if
            // PropertySet invokes the lambda.
            interactor.PropertySet<FdtList<BusCategory>>("ActiveProtocols", (newValue) => WrappedObject.ActiveProtocols = newValue, value);
         }
      }
      #endregion

      #endregion

      #region Public Methods

      #region GetAddressInfo
      public AddressInfo GetAddressInfo(Guid protocolId) {
         var interactor = InfrastructureService.CreateSynchronousCallInteractor(this);
         // The argument reaches the wrapped call as a lambda parameter and is also passed
         // separately, so the interactor receives it alongside the call; the wrapped result is
         // returned unchanged.
         return interactor.MethodCall((Guid arg1) => WrappedObject.GetAddressInfo(arg1), protocolId); ;
      }
      #endregion


      #region SetAddressInfo
      public void SetAddressInfo(AddressInfo deviceAddresses) {
         var interactor = InfrastructureService.CreateSynchronousCallInteractor(this);
         interactor.MethodCall((AddressInfo arg1) => WrappedObject.SetAddressInfo(arg1), deviceAddresses); ;
      }
      #endregion

      #region GetNetworkDataInfo
      public NetworkDataInfo GetNetworkDataInfo(Guid protocolId) {
         var interactor = InfrastructureService.CreateSynchronousCallInteractor(this);
         return interactor.MethodCall((Guid arg1) => WrappedObject.GetNetworkDataInfo(arg1), protocolId); ;
      }
      #endregion


      #region SetNetworkData
      public void SetNetworkData(NetworkData networkData) {
         var interactor = InfrastructureService.CreateSynchronousCallInteractor(this);
         interactor.MethodCall((NetworkData arg1) => WrappedObject.SetNetworkData(arg1), networkData); ;
      }
      #endregion
      #endregion

      #region Events

      #region AddressInfoChanged
      public event AddressInfoChangedEventHandler AddressInfoChanged;

      /// <summary>
      /// Subscribed to the wrapped object's AddressInfoChanged. It packs the arguments into an
      /// object array in handler parameter order and passes the current AddressInfoChanged
      /// delegate, which is null when nobody has subscribed, to the event interactor.
      /// </summary>
      private void InvokeAddressInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedDeviceAddresses) {
         var interactor = InfrastructureService.CreateEventInteractor(this);
         interactor.EventInvoke("AddressInfoChanged", AddressInfoChanged, new object[] { dtmSystemTag, protocolId, changedDeviceAddresses });
      }
      #endregion

      #region NetworkDataInfoChanged
      public event NetworkDataInfoChangedEventHandler NetworkDataInfoChanged;

      private void InvokeNetworkDataInfoChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedNetworkDataItems) {
         var interactor = InfrastructureService.CreateEventInteractor(this);
         interactor.EventInvoke("NetworkDataInfoChanged", NetworkDataInfoChanged, new object[] { dtmSystemTag, protocolId, changedNetworkDataItems });
      }
      #endregion
      #endregion

      #region Overrides of Interactor
      protected override void AddEventHandlers() {
         // Method-group delegates built from the same instance and method compare equal, which is
         // what lets RemoveEventHandlers detach exactly these two handlers.
         WrappedObject.AddressInfoChanged += InvokeAddressInfoChanged;
         WrappedObject.NetworkDataInfoChanged += InvokeNetworkDataInfoChanged;
      }

      protected override void RemoveEventHandlers() {
         WrappedObject.AddressInfoChanged -= InvokeAddressInfoChanged;
         WrappedObject.NetworkDataInfoChanged -= InvokeNetworkDataInfoChanged;
      }
      #endregion
   }
}
