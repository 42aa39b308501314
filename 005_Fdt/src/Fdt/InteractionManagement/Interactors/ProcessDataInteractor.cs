/*
 * Forwards IProcessData to a wrapped object through interactors from InfrastructureService.
 * Reading process data is asynchronous: Begin returns the interactor itself as the IAsyncResult,
 * and End recovers it, collects the wrapped result and disposes it. SetIOSignalInfo is a plain
 * synchronous forward of all four arguments. ProcessDataChanged raised by the wrapped object is
 * relayed through an event interactor.
 */
using System;
using System.Runtime.InteropServices;
using Fdt.ClrExtension.Container;
using Fdt.Dtm.IO;
using Fdt.Dtm.ProcessImage;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors {
   [InternalComponent]
   internal class ProcessDataInteractor : Interactor<IProcessData>, IProcessData {

      #region Public Methods

      #region GetProcessData
      public IAsyncResult BeginGetProcessData(Guid protocolId, AsyncCallback callback, object asyncState) {
         // This operation takes no progress callback, so null is passed where other interactors
         // pass progress, and the BeginXyzA variant is used instead of BeginXyzPa.
         var interactor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
         interactor.BeginXyzA(WrappedObject.BeginGetProcessData, protocolId, callback, asyncState);
         return interactor;
      }

      public ProcessDataInfo EndGetProcessData(IAsyncResult asyncResult) {
         var interactor = CheckAsyncResult(asyncResult);
         // The result is stored before Dispose so it can still be returned once the interactor is
         // released.
         var result = interactor.EndXyz(WrappedObject.EndGetProcessData);
         interactor.Dispose();
         return result;
      }
      #endregion

      #region SetIOSignalInfo
      public void SetIOSignalInfo(Guid protocolId, string id, string frameApplicationTag, bool isLocked) {
         var interactor = InfrastructureService.CreateSynchronousCallInteractor(this);
         interactor.MethodCall((Guid arg1, string arg2, string arg3, bool arg4) => WrappedObject.SetIOSignalInfo(arg1, arg2, arg3, arg4), protocolId, id, frameApplicationTag, isLocked); ;
      }
      #endregion
      #endregion

      #region Events

      #region ProcessDataChanged
      public event ProcessDataChangedEventHandler ProcessDataChanged;

      /// <summary>
      /// Forwards the wrapped event with dtmSystemTag, protocolId and the changed signal references
      /// in handler parameter order.
      /// </summary>
      private void InvokeProcessDataChanged(Guid dtmSystemTag, Guid protocolId, FdtList<IdReference> changedIOSignalInfos) {
         var interactor = InfrastructureService.CreateEventInteractor(this);
         interactor.EventInvoke("ProcessDataChanged", ProcessDataChanged, new object[] { dtmSystemTag, protocolId, changedIOSignalInfos });
      }
      #endregion
      #endregion

      #region Overrides of Interactor
      protected override void AddEventHandlers() {
         WrappedObject.ProcessDataChanged += InvokeProcessDataChanged;
      }

      protected override void RemoveEventHandlers() {
         WrappedObject.ProcessDataChanged -= InvokeProcessDataChanged;
      }
      #endregion
   }
}
