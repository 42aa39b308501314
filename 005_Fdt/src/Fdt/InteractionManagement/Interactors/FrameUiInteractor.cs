/*
 * Exposes an IFrameUi by forwarding its calls to WrappedObject through interactors from
 * InfrastructureService. The message box overloads and ShowProgress are synchronous: each creates
 * a fresh synchronous call interactor and hands it the wrapped method group and the arguments. The
 * asynchronous members come in Begin/End pairs. Begin creates an AsyncCallInteractor holding the
 * caller's callback and state, starts the wrapped Begin through it, and returns that interactor as
 * the IAsyncResult. End gets the interactor back through CheckAsyncResult, calls the wrapped End
 * on it, and then disposes it. The IAsyncResult given to an End must therefore be the one its
 * matching Begin returned.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.Functions;
using Fdt.Frame.Ui;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IFrameUi.
    /// </summary>
    internal class FrameUiInteractor : Interactor<IFrameUi>, IFrameUi
    {
        /// <summary>
        /// Each overload passes WrappedObject.ShowMessageBox as a method group; the explicit type
        /// arguments select which wrapped overload binds, and the last one is always the
        /// MessageBoxResult return type.
        /// </summary>
        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<string, System.Windows.MessageBoxResult>(WrappedObject.ShowMessageBox, messageBoxText);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<string, string, System.Windows.MessageBoxResult>(WrappedObject.ShowMessageBox, messageBoxText, caption);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<string, string, System.Windows.MessageBoxButton, System.Windows.MessageBoxResult>(WrappedObject.ShowMessageBox, messageBoxText, caption, button);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<string, string, System.Windows.MessageBoxButton, System.Windows.MessageBoxImage, System.Windows.MessageBoxResult>(WrappedObject.ShowMessageBox, messageBoxText, caption, button, icon);
        }

        public System.Windows.MessageBoxResult ShowMessageBox(string messageBoxText, string caption, System.Windows.MessageBoxButton button, System.Windows.MessageBoxImage icon, System.Windows.MessageBoxResult defaultResult)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<string, string, System.Windows.MessageBoxButton, System.Windows.MessageBoxImage, System.Windows.MessageBoxResult, System.Windows.MessageBoxResult>(WrappedObject.ShowMessageBox, messageBoxText, caption, button, icon, defaultResult);
        }

        /// <summary>
        /// The cancel handler goes to the wrapped method as it is given; it is not rerouted through
        /// a job queue the way the asynchronous callbacks are.
        /// </summary>
        public IProgressUi ShowProgress(string message, CancelEventHandler cancelCallback)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<string, CancelEventHandler, IProgressUi>(WrappedObject.ShowProgress, message, cancelCallback);
        }

        public IAsyncResult BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState)
        {
            // The null argument means no progress callback. The interactor stores the caller's
            // callback and asyncState here; BeginXyzA ignores the copies it is handed and gives
            // the wrapped object the interactor's own completion handler instead.
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginOpenDtmUi, function, callback, asyncState);
            // The caller receives the interactor itself, not the wrapped object's IAsyncResult;
            // the interactor keeps that wrapped result for EndOpenDtmUi to use.
            return asyncCallInteractor;
        }

        public void EndOpenDtmUi(IAsyncResult asyncResult)
        {
            // CheckAsyncResult turns the caller's IAsyncResult back into the interactor that
            // BeginOpenDtmUi created.
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndOpenDtmUi);
            // Dispose only marks the interactor as disposed and closes its wait handle. If
            // completion has not yet been signalled, the handle is closed later, in
            // SignalAsyncCallback.
            asyncCallInteractor.Dispose();
        }

        public IAsyncResult BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginCloseDtmUi, invokeId, callback, asyncState);
            return asyncCallInteractor;
        }

        public void EndCloseDtmUi(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndCloseDtmUi);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// The modal variant follows the same Begin/End pattern; only its End returns a value.
        /// </summary>
        public IAsyncResult BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginOpenDtmUiModal, function, callback, asyncState);
            return asyncCallInteractor;
        }

        public FunctionResult EndOpenDtmUiModal(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            // EndXyz runs the wrapped End on the stored wrapped result and logs the FunctionResult
            // it returns; the result is captured before Dispose.
            FunctionResult result = asyncCallInteractor.EndXyz(WrappedObject.EndOpenDtmUiModal);
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// Both hooks are empty, so no events of the wrapped object are forwarded.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
