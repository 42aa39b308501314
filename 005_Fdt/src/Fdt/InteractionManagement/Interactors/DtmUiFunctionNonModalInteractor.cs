/*
 * Wraps an IDtmUiFunctionNonModal as a root interactor, routing its properties, its Init and Close
 * calls and its control creation through helpers from InfrastructureService in the same way as the
 * control function wrapper. It also relays three events. AddEventHandlers hooks private Invoke
 * methods onto the wrapped object's events, and each Invoke raises this object's matching event
 * through an event interactor, so subscribers attach to this object rather than to the wrapped
 * one. RemoveEventHandlers detaches the same three handlers.
 */
using System;
using Fdt.Dtm.Ui;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Utilities;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DtmUiFunctionNonModalInteractor : RootInteractor<IDtmUiFunctionNonModal>, IDtmUiFunctionNonModal
    {
        #region Events

        /// <summary>
        /// Raised by InvokeDataSourceChanged when the wrapped object reports a new data source.
        /// </summary>
        public event DataSourceChangedHandler DataSourceChanged;

        public event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged;

        /// <summary>
        /// Raised with two arguments, the active flag and a descriptor, passed in that order.
        /// </summary>
        public event ServiceModeActiveChangedHandler ServiceModeActiveChanged;

        #endregion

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
                // The setter hands over the property name, an assigning delegate and the value, as
                // in the control wrapper.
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

        /// <summary>
        /// OperationMode, CurrentParameterSummaryState, CurrentDataSource, CustomActions and
        /// StandardActions are read-only, and each read builds a new property helper.
        /// </summary>
        public UiOperationMode OperationMode
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("OperationMode", () => WrappedObject.OperationMode);
            }
        }

        public ParametersSummaryState CurrentParameterSummaryState
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("CurrentParameterSummaryState", () => WrappedObject.CurrentParameterSummaryState);
            }
        }

        public DataSource CurrentDataSource
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("CurrentDataSource", () => WrappedObject.CurrentDataSource);
            }
        }

        public IApplicationSpecificActions CustomActions
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("CustomActions", () => WrappedObject.CustomActions);
            }
        }

        public IStandardActions StandardActions
        {
            get
            {
                IPropertyInteractor interactionHelper = InfrastructureService.CreatePropertyInteractor(this);
                return interactionHelper.PropertyGet("StandardActions", () => WrappedObject.StandardActions);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Message types are loaded only when dtmUiMessaging is non-null, and the loading happens
        /// before the wrapped BeginInit starts.
        /// </summary>
        public IAsyncResult BeginInit(string dtmRootPath, int functionId, string initData, Dtm.TypeInfo dtmTypeInfo, Dtm.IDtmUiMessaging dtmUiMessaging, UserInfo userInfo, Frame.IFrame frame, CloseMeRequestHandler closeMeRequestCallback, Guid invokeId, bool showIdentificationArea, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // if supportd message definitions come from an DTM UI client we load the corresponding DataExchange messages here dynamically
            if (dtmUiMessaging != null)
                MessageTypeLoader.LoadMessageTypes(dtmUiMessaging.UiMessageTypes, MessageTypeLoader.LoadingCategory.DtmUi, dtmRootPath);

            var interactionHelper = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);

            interactionHelper.BeginXyzPa(WrappedObject.BeginInit, dtmRootPath, functionId, initData, dtmTypeInfo, dtmUiMessaging, userInfo, frame, closeMeRequestCallback, invokeId, showIdentificationArea, progress, callback, asyncState);

            // The helper built above is the IAsyncResult that EndInit must later receive.
            return interactionHelper;
        }

        public void EndInit(IAsyncResult asyncResult)
        {
            var interactionHelper = CheckAsyncResult(asyncResult);

            interactionHelper.EndXyz(WrappedObject.EndInit);

            // The helper is disposed after the wrapped EndInit completes, since there is no result
            // to keep.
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

            Dtm.Functions.FunctionResult result = interactionHelper.EndXyz(WrappedObject.EndClose);

            // The helper is disposed before the close result is returned to the caller.
            interactionHelper.Dispose();

            return result;
        }

        public object CreateControl()
        {
            var interactionHelper = InfrastructureService.CreateSynchronousCallInteractor(this);

            // The control is returned as an untyped object, and its concrete type is up to the
            // wrapped object.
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
            // Each handler added here must be removed in RemoveEventHandlers with the same method;
            // otherwise the wrapped object's events keep a reference to this interactor.
            WrappedObject.DataSourceChanged += InvokeDataSourceChanged;
            WrappedObject.ParametersSummaryStateChanged += InvokeParametersSummaryStateChanged;
            WrappedObject.ServiceModeActiveChanged += InvokeServiceModeActiveChanged;
        }

        protected override void RemoveEventHandlers()
        {
            // Unsubscribing uses the same method groups, which compare equal to the delegates
            // added earlier, so each removal matches its addition.
            WrappedObject.DataSourceChanged -= InvokeDataSourceChanged;
            WrappedObject.ParametersSummaryStateChanged -= InvokeParametersSummaryStateChanged;
            WrappedObject.ServiceModeActiveChanged -= InvokeServiceModeActiveChanged;
        }

        private void InvokeDataSourceChanged(DataSource newDataSource)
        {
            // A new event helper is made for each notification and receives the event name, this
            // object's delegate for that event, and the new value.
            IEventInteractor interactionHelper = InfrastructureService.CreateEventInteractor(this);
            interactionHelper.EventInvoke("DataSourceChanged", DataSourceChanged, newDataSource);
        }

        private void InvokeParametersSummaryStateChanged(ParametersSummaryState newSummaryState)
        {
            IEventInteractor interactionHelper = InfrastructureService.CreateEventInteractor(this);
            // The summary state follows the same pattern and passes the single new state.
            interactionHelper.EventInvoke("ParametersSummaryStateChanged", ParametersSummaryStateChanged, newSummaryState);
        }

        private void InvokeServiceModeActiveChanged(bool serviceModeIsActive, string descriptor)
        {
            IEventInteractor interactionHelper = InfrastructureService.CreateEventInteractor(this);
            // The two handler arguments are packed into an object array in parameter order, unlike
            // the single-value events above.
            interactionHelper.EventInvoke("ServiceModeActiveChanged", ServiceModeActiveChanged, new object[] { serviceModeIsActive, descriptor });
        }

        #endregion
    }
}
