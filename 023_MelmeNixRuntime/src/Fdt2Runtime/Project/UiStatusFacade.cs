/*
 * Gives a frame one object for a DTM's UI-related status. Some values (communication allowed,
 * online state, communication in progress, service mode, device status) are cached and updated by
 * event handlers. Others are read live from the DTM or its non-modal UI function. DTM, UI and
 * online-operation events are raised again to this object's own subscribers. The constructor
 * subscribes every handler and Dispose unsubscribes the same set, so the object stays attached to
 * the DTM until it is disposed. Device status is read through the DTM's online operations, and
 * both the end call and DeviceStatusChanged update the cached value.
 */
using System;

using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.Ui;
using Fdt.Dtm.DataAccess;

namespace MelmeNix.DtmRuntime.Fdt2.Project
{
    internal sealed class UiStatusFacade : IUiStatusFacade
    {
        /// <summary>
        /// Source of the DTM and of the online flag behind IsCommunicationAllowed, and publisher of
        /// DTMStateChanged.
        /// </summary>
        private readonly IDtmContainerFdt2 _dtmContainer;
        private readonly IDtm _dtm;
        /// <summary>
        /// Source of the data source, the parameter summary state and the service-mode events.
        /// </summary>
        private readonly IDtmUiFunctionNonModal _dtmUi;

        public UiStatusFacade(IDtmContainerFdt2 dtmContainer, IDtmUiFunctionNonModal dtmUiFunction)
        {
            _dtmContainer = dtmContainer;
            _dtm = _dtmContainer.Dtm;
            _dtmUi = dtmUiFunction;

            // Starting snapshot. CommunicationInProgress and ServiceModeIsActive begin as false
            // whatever the DTM is doing, and ServiceModeDescriptor and CachedDeviceStatus keep
            // their defaults until the first matching event arrives.
            IsCommunicationAllowed = _dtmContainer.IsOnline;
            OnlineState = _dtmContainer.OnlineState;
            CommunicationInProgress = false;
            ServiceModeIsActive = false;

            ConnectEvents();
        }

        #region Public state Properties

        /// <summary>
        /// Taken from the container's IsOnline, and refreshed on both DTMStateChanged and the DTM's
        /// OnlineStateChanged.
        /// </summary>
        public bool IsCommunicationAllowed { get; private set; }

        public OnlineState OnlineState { get; private set; }

        public bool CommunicationInProgress { get; private set; }

        public DataSource DataSource
        {
            get { return _dtmUi.CurrentDataSource; }
        }

        public ModificationInDtm ModifiedInDtm
        {
            get { return _dtm.InstanceData.ModifiedInDtm; }
        }

        /// <summary>
        /// Null when the DTM has no device data; otherwise the device data's modification state.
        /// </summary>
        public ModificationInDevice? ModifiedInDevice
        {
            get
            {
                var deviceData = _dtm.DeviceData;
                return deviceData?.ModifiedInDevice;
            }
        }

        public ParametersSummaryState ParameterSummaryState
        {
            get { return _dtmUi.CurrentParameterSummaryState; }
        }

        public bool ServiceModeIsActive { get; private set; }

        public string ServiceModeDescriptor { get; private set; }

        #endregion

        /// <summary>
        /// Informs the FRAME whether the connected DTM supports online operation.
        /// </summary>
        public bool SupportsOnlineOperation
        {
            // Same test BeginReadDeviceStatus uses, so a false value here means that call throws
            // NotSupportedException.
            get { return _dtm.OnlineOperations != null; }
        }

        public DeviceStatus CachedDeviceStatus { get; private set; }

        /// <summary>
        /// Only forwards to the DTM's online operations; the result is cached when
        /// EndReadDeviceStatus is called with the returned handle.
        /// </summary>
        public IAsyncResult BeginReadDeviceStatus(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var onlineFunction = _dtm.OnlineOperations;
            if (onlineFunction == null)
            {
                throw new NotSupportedException("The DTM does not implemented the IOnlineOperation interface.");
            }

            return onlineFunction.BeginReadDeviceStatus(progress, callback, asyncState);
        }

        public DeviceStatus EndReadDeviceStatus(IAsyncResult asyncResult)
        {
            // Expects the handle from BeginReadDeviceStatus, so the DTM has online operations; the
            // result is cached before it is returned.
            var result = _dtm.OnlineOperations.EndReadDeviceStatus(asyncResult);
            CachedDeviceStatus = result;
            return result;
        }

        #region events

        public event OnlineStateChangedEventHandler OnlineStateChanged;

        public event CommunicationInProgressChangedEventHandler CommunicationInProgressChanged;

        public event Fdt.Dtm.DataAccess.ModifiedInDtmChangedEventHandler ModifiedInDtmChanged;

        public event Fdt.Dtm.DataAccess.ModifiedInDeviceChangedEventHandler ModifiedInDeviceChanged;

        public event DataSourceChangedHandler DataSourceChanged;

        public event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged;

        public event ServiceModeActiveChangedHandler ServiceModeActiveChanged;

        public event DeviceStatusChangedEventHandler DeviceStatusChanged;

        #endregion

        /// <summary>
        /// Detaches every handler from the DTM, the UI function and the online operations; until
        /// then those sources keep references to this object.
        /// </summary>
        public void Dispose()
        {
            DisconnectEvents();
        }

        #region protected and private methods

        private void ConnectEvents()
        {
            ConnectDtmEvents();
            ConnectDtmUiEvents();
            ConnectOnlineEvents();
        }

        private void DisconnectEvents()
        {
            DisconnectDtmEvents();
            DisconnectDtmUiEvents();
            DisconnectOnlineEvents();
        }

        /// <summary>
        /// The device-data handler is attached only if DeviceData exists now; a DTM that gains
        /// device data later raises no ModifiedInDeviceChanged through this object.
        /// </summary>
        private void ConnectDtmEvents()
        {
            _dtmContainer.Events.DTMStateChanged += HandleDtmStateChanged;

            _dtm.OnlineStateChanged += HandlerOnlineStateChanged;
            _dtm.CommunicationInProgressChanged += HandleCommunicationInProgressChanged;
            _dtm.InstanceData.ModifiedInDtmChanged += HandlerModifiedInDtmChanged;

            var deviceData = _dtm.DeviceData;
            if (deviceData != null)
            {
                deviceData.ModifiedInDeviceChanged += HandleModifiedInDeviceChanged;
            }
        }

        private void DisconnectDtmEvents()
        {
            _dtmContainer.Events.DTMStateChanged -= HandleDtmStateChanged;

            _dtm.OnlineStateChanged -= HandlerOnlineStateChanged;
            _dtm.CommunicationInProgressChanged -= HandleCommunicationInProgressChanged;
            _dtm.InstanceData.ModifiedInDtmChanged -= HandlerModifiedInDtmChanged;

            // DeviceData is read again here, and the handler is removed only if it is non-null
            // now.
            var deviceData = _dtm.DeviceData;
            if (deviceData != null)
            {
                deviceData.ModifiedInDeviceChanged -= HandleModifiedInDeviceChanged;
            }
        }

        private void ConnectDtmUiEvents()
        {
            _dtmUi.DataSourceChanged += HandleDataSourceChanged;
            _dtmUi.ParametersSummaryStateChanged += HandlerParametersSummaryStateChanged;
            _dtmUi.ServiceModeActiveChanged += HandlerServiceModeActiveChanged;
        }

        private void DisconnectDtmUiEvents()
        {
            _dtmUi.DataSourceChanged -= HandleDataSourceChanged;
            _dtmUi.ParametersSummaryStateChanged -= HandlerParametersSummaryStateChanged;
            _dtmUi.ServiceModeActiveChanged -= HandlerServiceModeActiveChanged;
        }

        /// <summary>
        /// Any exception while reading OnlineOperations is treated as the DTM having no online
        /// interface, so no device-status subscription is made and construction continues.
        /// </summary>
        private void ConnectOnlineEvents()
        {
            try
            {
                var onlineFunction = _dtm.OnlineOperations;
                if (onlineFunction != null)
                {
                    onlineFunction.DeviceStatusChanged += HandleDeviceStatusChanged;
                }
            }
            catch (Exception)
            {
                //No IOnlineFunction
            }
        }

        private void DisconnectOnlineEvents()
        {
            try
            {
                var onlineFunction = _dtm.OnlineOperations;
                if (onlineFunction != null)
                {
                    onlineFunction.DeviceStatusChanged -= HandleDeviceStatusChanged;
                }
            }
            catch (Exception)
            {
                //No IOnlineFunction
            }
        }

        private void RaiseOnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, CommunicationError error)
        {
            OnlineStateChanged?.Invoke(dtmSystemTag, onlineState, error);
        }

        #endregion

        #region event handlers

        /// <summary>
        /// A container state change only refreshes IsCommunicationAllowed and raises nothing;
        /// online-state subscribers are told only through the DTM's own event.
        /// </summary>
        private void HandleDtmStateChanged(object sender, string dtmId, MelmeNix.Runtime.DTMStateEnum dtmState, MelmeNix.Runtime.CommunicationError error)
        {
            IsCommunicationAllowed = _dtmContainer.IsOnline;
        }

        /// <summary>
        /// Cached values are updated before the event is raised, so subscribers that read the
        /// properties see the new state.
        /// </summary>
        private void HandlerOnlineStateChanged(Guid dtmSystemTag, OnlineState onlineState, CommunicationError error)
        {
            IsCommunicationAllowed = _dtmContainer.IsOnline;
            OnlineState = onlineState;
            RaiseOnlineStateChanged(dtmSystemTag, onlineState, error);
        }

        private void HandleCommunicationInProgressChanged(Guid dtmSystemTag, bool isCommunicating)
        {
            CommunicationInProgress = isCommunicating;
            CommunicationInProgressChanged?.Invoke(dtmSystemTag, isCommunicating);
        }

        /// <summary>
        /// ModifiedInDtm is read live from instance data, so this handler and the next three only
        /// forward the event without caching.
        /// </summary>
        private void HandlerModifiedInDtmChanged(Guid dtmSystemTag, bool modifiedInDtm)
        {
            ModifiedInDtmChanged?.Invoke(dtmSystemTag, modifiedInDtm);
        }

        private void HandleModifiedInDeviceChanged(Guid dtmSystemTag, bool modifiedOnline)
        {
            ModifiedInDeviceChanged?.Invoke(dtmSystemTag, modifiedOnline);
        }

        private void HandleDataSourceChanged(DataSource newDataSource)
        {
            DataSourceChanged?.Invoke(newDataSource);
        }

        private void HandlerParametersSummaryStateChanged(ParametersSummaryState newSummaryState)
        {
            ParametersSummaryStateChanged?.Invoke(newSummaryState);
        }

        /// <summary>
        /// Both values are cached before the event is raised, so ServiceModeDescriptor matches the
        /// flag a subscriber reads.
        /// </summary>
        private void HandlerServiceModeActiveChanged(bool serviceModeIsActive, string descriptor)
        {
            ServiceModeIsActive = serviceModeIsActive;
            ServiceModeDescriptor = descriptor;
            ServiceModeActiveChanged?.Invoke(serviceModeIsActive, descriptor);
        }

        /// <summary>
        /// Pushed status replaces the cache just as EndReadDeviceStatus does, so the most recent of
        /// the two wins.
        /// </summary>
        private void HandleDeviceStatusChanged(Guid dtmSystemTag, DeviceStatus newDeviceStatus)
        {
            CachedDeviceStatus = newDeviceStatus;
            DeviceStatusChanged?.Invoke(dtmSystemTag, newDeviceStatus);
        }

        #endregion
    }
}
