/*
 * Wraps IProcessImage so that property access, calls and events on the wrapped object all go
 * through interactors from InfrastructureService. BusMasterInfo is read and written through a
 * property interactor. Process image info is fetched and stored asynchronously: each Begin returns
 * its interactor as the IAsyncResult, which End, and for the fetch also Cancel, must receive back.
 * SetIOSignalInfo is a synchronous forward. ProcessImageChanged raised by the wrapped object
 * reaches this class's subscribers through the private handler attached in AddEventHandlers.
 */
using System;
using System.Runtime.InteropServices;
using Fdt.ClrExtension.Container;
using Fdt.Dtm.ProcessImage;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors {
   [InternalComponent]
   internal class ProcessImageInteractor : Interactor<IProcessImage>, IProcessImage {

      #region Public properties

      #region BusMasterInfo
      /// <summary>
      /// The literal "BusMasterInfo" in both accessors has to be kept in step with the property
      /// name by hand.
      /// </summary>
      public FdtList<BusMasterInfo> BusMasterInfo {
         get {
            var interactor = InfrastructureService.CreatePropertyInteractor(this);
            return interactor.PropertyGet("BusMasterInfo", () => WrappedObject.BusMasterInfo);
         }
         set {
            var interactor = InfrastructureService.CreatePropertyInteractor(this);
            interactor.PropertySet<FdtList<BusMasterInfo>>("BusMasterInfo", (newValue) => WrappedObject.BusMasterInfo = newValue, value);
         }
      }
      #endregion

      #endregion

      #region Public Methods

      #region GetProcessImageInfo
      public IAsyncResult BeginGetProcessImageInfo(string masterId, ProgressCallback progress, AsyncCallback callback, object asyncState) {
         var interactor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
         // masterId is forwarded ahead of progress, callback and asyncState, in the order of this
         // method's own parameters.
         interactor.BeginXyzPa(WrappedObject.BeginGetProcessImageInfo, masterId, progress, callback, asyncState);
         return interactor;
      }

      public void CancelGetProcessImageInfo(IAsyncResult asyncResult) {
         var interactor = CheckAsyncResult(asyncResult);
         // Only the fetch can be cancelled; SetProcessImageInfo has no cancel method in this
         // class.
         interactor.CancelXyz(WrappedObject.CancelGetProcessImageInfo);
      }

      public ProcessImageInfo EndGetProcessImageInfo(IAsyncResult asyncResult) {
         var interactor = CheckAsyncResult(asyncResult);
         var result = interactor.EndXyz(WrappedObject.EndGetProcessImageInfo);
         // Dispose follows EndXyz, and the result outlives the interactor through the local.
         interactor.Dispose();
         return result;
      }
      #endregion

      #region SetProcessImageInfo
      public IAsyncResult BeginSetProcessImageInfo(string masterId, ProcessImageInfo processImageDescription, ProgressCallback progress,
                                                   AsyncCallback callback, object asyncState) {
         var interactor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
         // Both masterId and the description are forwarded. The interactor returned here is the
         // object EndSetProcessImageInfo expects back.
         interactor.BeginXyzPa(WrappedObject.BeginSetProcessImageInfo, masterId, processImageDescription, progress, callback, asyncState);
         return interactor;
      }


      public void EndSetProcessImageInfo(IAsyncResult asyncResult) {
         var interactor = CheckAsyncResult(asyncResult);
         // The wrapped End returns nothing, yet it still goes through EndXyz before the interactor
         // is disposed.
         interactor.EndXyz(WrappedObject.EndSetProcessImageInfo);
         interactor.Dispose();
      }
      #endregion


      #region SetIOSignalInfo
      public void SetIOSignalInfo(string id, string frameApplicationTag, bool isLocked) {
         var interactor = InfrastructureService.CreateSynchronousCallInteractor(this);
         // Unlike the IProcessData version, no protocolId is taken; the three arguments reach the
         // wrapped call in the same order.
         interactor.MethodCall((string arg1, string arg2, bool arg3) => WrappedObject.SetIOSignalInfo(arg1, arg2, arg3), id, frameApplicationTag, isLocked); ;
      }
      #endregion
      #endregion
      
      #region Events

      #region ProcessImageChanged
      public event ProcessImageChangedEventHandler ProcessImageChanged;

      /// <summary>
      /// A masterId string, not a protocol Guid, identifies where the change happened; it sits
      /// second in the argument array to match the handler's parameters.
      /// </summary>
      private void InvokeProcessImageChanged(Guid dtmSystemTag, string masterId, FdtList<IdReference> changedProcessImageItems) {
         var interactor = InfrastructureService.CreateEventInteractor(this);
         interactor.EventInvoke("ProcessImageChanged", ProcessImageChanged, new object[] { dtmSystemTag, masterId, changedProcessImageItems });
      }

      #endregion

      #endregion

      #region Overrides of Interactor
      protected override void AddEventHandlers() {
         WrappedObject.ProcessImageChanged += InvokeProcessImageChanged;
      }

      protected override void RemoveEventHandlers() {
         WrappedObject.ProcessImageChanged -= InvokeProcessImageChanged;
      }
      #endregion
   }
}
