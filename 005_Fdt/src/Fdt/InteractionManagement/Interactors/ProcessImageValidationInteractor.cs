/*
 * Forwards the begin, cancel and end calls of IProcessImageValidation to the wrapped object. The
 * async call interactor created in the begin call is what the caller holds, and the caller must
 * hand it back to cancel or end.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.ProcessImage;
using Fdt.Frame;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IProcessImageValidation.
    /// </summary>
    internal class ProcessImageValidationInteractor : Interactor<IProcessImageValidation>, IProcessImageValidation
    {
        public IAsyncResult BeginValidateProcessImage(ProcessImageInfo processImageInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The progress callback goes both to the interactor's creation and to BeginXyzPa,
            // which forwards the wrapped object's progress to it.
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginValidateProcessImage, processImageInfo, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        public void CancelValidateProcessImage(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            // Cancel leaves the interactor undisposed, because the end call still needs it.
            asyncCallInteractor.CancelXyz(WrappedObject.CancelValidateProcessImage);
        }

        public bool EndValidateProcessImage(IAsyncResult asyncResult)
        {
            // CheckAsyncResult yields the interactor behind the caller's IAsyncResult.
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            bool result = asyncCallInteractor.EndXyz(WrappedObject.EndValidateProcessImage);
            asyncCallInteractor.Dispose();
            return result;
        }

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
