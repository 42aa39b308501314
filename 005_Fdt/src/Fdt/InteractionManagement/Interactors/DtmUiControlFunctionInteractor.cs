/*
 * Wraps an IDtmUiControlFunction as a root interactor. Property reads and writes go through
 * property interactors, Init and Close go through async call interactors, and CreateControl and
 * ControlLoaded go through synchronous call interactors. Before BeginInit reaches the wrapped
 * object, it may load the message types named by the UI messaging object, so they are in place
 * when the wrapped init runs. Each Begin returns its helper as the IAsyncResult, and the matching
 * End recovers it with CheckAsyncResult, completes the call and disposes it. No events are
 * forwarded.
 */
using System;
using Fdt.Dtm.Ui;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Utilities;

namespace Fdt.InteractionManagement.Interactors
{
	internal class DtmUiControlFunctionInteractor : RootInteractor<IDtmUiControlFunction>, IDtmUiControlFunction
    {
        #region Properties

        public string DtmSystemGuiLabel
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("DtmSystemGuiLabel", () => WrappedObject.DtmSystemGuiLabel);
            }

            set
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                // The setter passes the property name, a delegate that assigns the wrapped
                // property, and the new value, so the write itself happens inside the helper.
                interactionHelper.PropertySet("DtmSystemGuiLabel", newValue => WrappedObject.DtmSystemGuiLabel = newValue, value);
            }
        }

        public Frame.TraceEventType TraceLevel
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("TraceLevel", () => WrappedObject.TraceLevel);
            }

            set
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                interactionHelper.PropertySet("TraceLevel", newValue => WrappedObject.TraceLevel = newValue, value);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// A null dtmUiMessaging skips the type loading and goes straight to the wrapped BeginInit.
        /// </summary>
        public IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, Dtm.TypeInfo dtmTypeInfo, Dtm.IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, Frame.IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // if supportd message definitions come from an DTM UI client we load the corresponding DataExchange messages here dynamically
            if (dtmUiMessaging != null)
                MessageTypeLoader.LoadMessageTypes(dtmUiMessaging.UiMessageTypes, MessageTypeLoader.LoadingCategory.DtmUi, dtmRootPath);

            // The progress callback, completion callback and state are given both to the helper
            // here and again to BeginXyzPa below.
            var interactionHelper = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

            // Every init argument is forwarded unchanged and in the same order that the wrapped
            // BeginInit takes them.
            interactionHelper.BeginXyzPa(WrappedObject.BeginInit, dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);

            return interactionHelper;
        }

        public void EndInit(IAsyncResult asyncResult)
        {
            var interactionHelper = CheckAsyncResult(asyncResult);

            // EndInit yields no value, so only completion and disposal remain.
            interactionHelper.EndXyz(WrappedObject.EndInit);

            interactionHelper.Dispose();
        }

        public IAsyncResult BeginClose(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var interactionHelper = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

            interactionHelper.BeginXyzPa(WrappedObject.BeginClose, progress, callback, asyncState);

            return interactionHelper;
        }

        public Dtm.Functions.FunctionResult EndClose(IAsyncResult asyncResult)
        {
            var interactionHelper = CheckAsyncResult(asyncResult);

            // The function result of the wrapped close is kept so that it can be returned after
            // the helper is disposed.
            Dtm.Functions.FunctionResult result = interactionHelper.EndXyz(WrappedObject.EndClose);

            interactionHelper.Dispose();

            return result;
        }

        /// <summary>
        /// The control comes back as an untyped object, just as the wrapped object creates it.
        /// </summary>
        public object CreateControl()
        {
            var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

            return interactionHelper.MethodCall(WrappedObject.CreateControl);
        }

        public void ControlLoaded()
        {
            var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

            interactionHelper.MethodCall(WrappedObject.ControlLoaded);
        }

        #endregion

        #region Event Handling

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion
    }
}
