/*
 * Connects a host's data calls to the wrapped DTM object in Fdt12XDtmObject by casting it to a
 * single instance data access interface or a single device data access interface. Instance data
 * reads, writes and item lists complete inside the call and return wrapped XML, or throw when the
 * DTM call fails or returns nothing. Device data list, read and write calls store the caller's
 * handler, set a shared pending flag and a new GUID request id, then ask the DTM to start the
 * request. The matching On…Response override later gives the XML to that handler and clears the
 * shared state. CancelDtmDeviceDataOperation clears the same state when the DTM accepts the
 * cancel.
 */
using System;
using System.Reflection;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Xml;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// Derived classes can override each public method, and the response overrides need the base
    /// call to stay first so that DtmFunctions handling runs before the handler.
    /// </summary>
    abstract class DtmSingleDataAccess : DtmFunctions
    {

        #region Private Fields
        /// <summary>
        /// One flag is shared by device data list, read and write requests, so a pending request of
        /// any kind blocks all three until a response, a rejected start or an accepted cancel
        /// clears it.
        /// </summary>
        private bool m_DeviceDataReadPending;
        /// <summary>
        /// Holds a GUID in the standard hyphenated form while a device request is pending and is
        /// reset to String.Empty afterwards; responses are matched against it case-insensitively.
        /// </summary>
        private string m_DeviceDataRequestId;
        /// <summary>
        /// At most one of these three handlers is set at a time, because the pending flag blocks
        /// new requests until the current one is cleared.
        /// </summary>
        private DTMDeviceDataListReadHandler m_DeviceDataListReadHandler;
        private DTMDeviceDataReadWriteHandler m_DeviceDataReadHandler;
        private DTMDeviceDataReadWriteHandler m_DeviceDataWriteHandler;
        #endregion

        #region Constructor
        protected DtmSingleDataAccess(IBaseAspects baseAspects) : base(baseAspects) { }
        #endregion

        #region Public Methods
        /// <summary>
        /// Completes inside the call: the DTM returns the selected instance items as XML, with no
        /// busy state, request id or pending flag involved.
        /// </summary>
        public virtual DTMItemListXml ReadDtmInstanceData(DTMItemSelectionListXml itemSelectionList)
        {

            if (itemSelectionList == null)
            {
                throw new ArgumentNullException("itemSelectionList");
            }

            //Check if DTM supports instance data access.
            Ralronex.Fdt100.IDtmSingleInstanceDataAccess instanceDataAccess = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleInstanceDataAccess;
            // The cast gives null when the DTM does not implement instance data access, and this
            // is reported as an unsupported function rather than as a read error.
            if (instanceDataAccess == null)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess004;
                throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
            }

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess006);

            string dtmXmlData;
            try
            {
                // Any exception from the DTM is wrapped in DTMDataReadException, and the original
                // exception becomes the inner exception.
                dtmXmlData = instanceDataAccess.Read(itemSelectionList.FdtXml);
            }
            catch (Exception ex)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess008;
                throw new DTMDataReadException(this, this.DtmId, message, ex);
            }

            // A null or empty reply counts as a failed read, so callers never receive an item list
            // built from empty XML.
            if (String.IsNullOrEmpty(dtmXmlData))
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess007;
                throw new DTMDataReadException(this, this.DtmId, message);
            }

            return new DTMItemListXml(dtmXmlData);
        }

        /// <summary>
        /// Mirrors ReadDtmInstanceData: the DTM writes the items and returns XML, and that XML is
        /// wrapped and returned as the result.
        /// </summary>
        public virtual DTMItemListXml WriteDtmInstanceData(DTMItemListXml dtmData)
        {
            if (dtmData == null)
            {
                throw new ArgumentNullException("dtmData");
            }

            //Check if DTM supports instance data access.
            Ralronex.Fdt100.IDtmSingleInstanceDataAccess instanceDataAccess = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleInstanceDataAccess;
            if (instanceDataAccess == null)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess004;
                throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
            }

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess009);

            string dtmXmlData;
            try
            {
                // Exceptions here become DTMDataWriteException, and a null or empty reply is
                // rejected below in the same way as for a read.
                dtmXmlData = instanceDataAccess.Write(dtmData.FdtXml);
            }
            catch (Exception ex)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess011;
                throw new DTMDataWriteException(this, this.DtmId, message, ex);
            }

            if (String.IsNullOrEmpty(dtmXmlData))
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess010;
                throw new DTMDataWriteException(this, this.DtmId, message);
            }

            return new DTMItemListXml(dtmXmlData);
        }

        /// <summary>
        /// Unlike the instance read and write, a DTM without instance data access does not cause an
        /// exception here; the caller receives an empty item info list.
        /// </summary>
        public virtual DTMItemInfoListXml GetDtmInstanceDataList()
        {
            // The variable misses holds the instance data access interface of the DTM object, or
            // null when the cast fails.
            Ralronex.Fdt100.IDtmSingleInstanceDataAccess misses = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleInstanceDataAccess;

            if (misses == null)
            {
                //1. Issue log event DtmNotSupportingInstanceDataAccess.
                this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess004);

                //2. Issue log event ReturningEmptyDataList.
                this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess005);

                // The empty list XML comes from XmlFunctions, so callers can handle the
                // unsupported case exactly like a DTM that has no items.
                string strEmptyItemListXml = XmlFunctions.CreateEmptyDtmItemInfoListXml();
                return new DTMItemInfoListXml(strEmptyItemListXml);
            }

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess001);

            string dtmItemListXml;
            try
            {
                // Both a throwing call and an empty reply below raise DTMDataListReadException
                // with the same message; only the inner exception tells the two cases apart.
                dtmItemListXml = misses.GetItemList();
            }
            catch (Exception ex)
            {
                string excMessage = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess002;
                throw new DTMDataListReadException(this, this.DtmId, excMessage, ex);
            }

            //Check if we received something, could be that someone returned /DtmItemInfoList
            //or just empty string
            if (String.IsNullOrEmpty(dtmItemListXml))
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess002;
                throw new DTMDataListReadException(this, this.DtmId, message);
            }

            // The XML is wrapped as returned and is not checked further here.
            return new DTMItemInfoListXml(dtmItemListXml);

        }

        #endregion Public Methods

        #region Virtual Methods
        /// <summary>
        /// Runs the base handling first and then raises OnDtmInstanceDataListChanged for this DTM,
        /// even when the id passed in belongs to another device type; that mismatch is only logged.
        /// </summary>
        public override void OnInstanceItemListChanged(string deviceTypeId)
        {
            base.OnInstanceItemListChanged(deviceTypeId);
            // The comparison ignores case and culture, so ids that differ only in letter case
            // count as the same DTM.
            if (!this.DtmId.Equals(deviceTypeId, StringComparison.InvariantCultureIgnoreCase))
            {
                // The log text is built from the name of this method and the device type name of
                // this DTM, not from the id that was passed in.
                string m = String.Format(MelmeNix.DtmRuntime.Fdt1.Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, MethodBase.GetCurrentMethod().Name, this.DtmData.DeviceTypeInfo.Name);
                this.LogEvent(LogEventTypeEnum.Informational, m);
            }

            ((DTMProxyEvents)this.Events).OnDtmInstanceDataListChanged(this, this.DtmId);
        }
        #endregion

        /// <summary>
        /// Starts an asynchronous item list request; the handler is called later from
        /// OnItemListResponse. Unlike the read and write methods, there is no Online state check.
        /// </summary>
        public virtual void ReadDtmDeviceDataList(DTMDeviceDataListReadHandler dataReadHandler)
        {
            //Check parameters of this call.
            if (dataReadHandler == null)
            {
                throw new ArgumentNullException("dataReadHandler");
            }

            //Only one active read/write operation is allowed per DTM instance.
            if (this.m_DeviceDataReadPending)
            {
                // Any pending list, read or write request blocks a new one until it completes or
                // is cancelled.
                throw new System.InvalidOperationException(MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess012);
            }

            // The handler, flag and id are stored before the support check, because the
            // unsupported branch below completes the request at once through OnItemListResponse,
            // which needs them.
            this.m_DeviceDataListReadHandler = dataReadHandler;
            this.m_DeviceDataReadPending = true;

            //Create a guid string for this read operation that will be used
            //to identify the DTM response that is delivered later.
            this.m_DeviceDataRequestId = Guid.NewGuid().ToString();

            // When the cast fails, the request completes right away instead of throwing.
            Ralronex.Fdt100.IDtmSingleDeviceDataAccess deviceData = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleDeviceDataAccess;

            if (deviceData == null)
            {
                //1. Issue log event DtmNotSupportingDeviceDataAccess.
                this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess016);

                //2. Issue log event ReturningEmptyDataList.
                this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess005);

                string strEmptyItemList = XmlFunctions.CreateEmptyDtmItemInfoListXml();
                // Passing the current request id makes OnItemListResponse accept this call: it
                // runs the handler with the empty list and clears the pending state before this
                // method returns.
                this.OnItemListResponse(this.m_DeviceDataRequestId, strEmptyItemList);
                return;
            }

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess013);
            try
            {
                // The DTM may answer inside this call; OnItemListResponse then clears the pending
                // flag before the check below.
                deviceData.ItemListRequest(this.m_DeviceDataRequestId);

                // Busy state is set only if the request is still pending, so a reply that arrived
                // during the call does not leave the DTM marked busy.
                if (this.m_DeviceDataReadPending)
                {
                    this.SetDtmBusyState(true);
                }
            }
            catch (Exception ex)
            {
                // A rejected start clears the handler, flag and id, so a new request can be made
                // at once.
                this.m_DeviceDataListReadHandler = null;
                this.m_DeviceDataReadPending = false;
                this.m_DeviceDataRequestId = String.Empty;

                throw new DTMDataListReadException(this, this.DtmId, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess015, ex);
            }
        }

        /// <summary>
        /// Starts an asynchronous read of the selected device items; the result reaches readHandler
        /// through OnReadResponse.
        /// </summary>
        public virtual void ReadDtmDeviceData(DTMItemSelectionListXml itemSelectionList, DTMDeviceDataReadWriteHandler readHandler)
        {
            //Check parameters of this call.
            if (itemSelectionList == null)
            {
                throw new ArgumentNullException("itemSelectionList");
            }

            if (readHandler == null)
            {
                throw new ArgumentNullException("readHandler");
            }

            //Only one active read/write operation is allowed per DTM instance.
            if (this.m_DeviceDataReadPending)
            {
                // The pending check, the support check and the state check all run before any
                // field changes, so a rejected call leaves an earlier request untouched.
                throw new System.InvalidOperationException(MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess012);
            }

            //The DTM has to support device data read access.
            Ralronex.Fdt100.IDtmSingleDeviceDataAccess deviceData = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleDeviceDataAccess;

            if (deviceData == null)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess016;
                throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
            }

            //The DTM process has to be up at least to online state.
            if (this.DtmState < MelmeNix.Runtime.DTMStateMachineEnum.Online)
            {
                // The check compares enum values by their order, so any state ordered below Online
                // is rejected.
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline;
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, message);
            }

            // The handler is stored before the request starts, because the DTM may answer from
            // inside ReadRequest.
            this.m_DeviceDataReadHandler = readHandler;
            this.m_DeviceDataReadPending = true;

            //Create a guid string for this read operation that will be used
            //to identify the DTM response that is delivered later.
            this.m_DeviceDataRequestId = Guid.NewGuid().ToString();

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess017);
            try
            {
                deviceData.ReadRequest(this.m_DeviceDataRequestId, itemSelectionList.FdtXml);

                // The busy state is skipped here when the response already arrived and cleared the
                // pending flag during the call.
                if (this.m_DeviceDataReadPending)
                {
                    this.SetDtmBusyState(true);
                }
            }
            catch (Exception ex)
            {
                // This rollback matches the one in ReadDtmDeviceDataList: it clears the handler,
                // flag and id, then wraps the DTM error.
                this.m_DeviceDataReadHandler = null;
                this.m_DeviceDataReadPending = false;
                this.m_DeviceDataRequestId = String.Empty;

                throw new MelmeNix.Runtime.Exceptions.DTMDataReadException(this, this.DtmId, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess019, ex);
            }
        }

        /// <summary>
        /// Starts an asynchronous device write; the DTM's answer is delivered to writeHandler
        /// through OnWriteResponse as an item list.
        /// </summary>
        public virtual void WriteDtmDeviceData(DTMItemListXml dtmData, DTMDeviceDataReadWriteHandler writeHandler)
        {
            //Check parameters of this call.
            if (dtmData == null)
            {
                throw new ArgumentNullException("dtmData");
            }

            if (writeHandler == null)
            {
                throw new ArgumentNullException("writeHandler");
            }

            //Only one active read/write operation is allowed per DTM instance.
            if (this.m_DeviceDataReadPending)
            {
                throw new System.InvalidOperationException(MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess012);
            }

            //The DTM has to support device data access.
            Ralronex.Fdt100.IDtmSingleDeviceDataAccess deviceData = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleDeviceDataAccess;

            if (deviceData == null)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess016;
                throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
            }

            //The DTM process has to be up at least to online state.
            if (this.DtmState < MelmeNix.Runtime.DTMStateMachineEnum.Online)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline;
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, message);
            }

            // The write handler uses the same pending flag and request id as the list and read
            // requests, so all three kinds of request exclude each other.
            this.m_DeviceDataWriteHandler = writeHandler;
            this.m_DeviceDataReadPending = true;

            //Create a guid string for this write operation that will be used
            //to identify the DTM response that is delivered later.
            this.m_DeviceDataRequestId = Guid.NewGuid().ToString();

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess020);
            try
            {
                // Setting busy state below and rolling back on an exception work the same way as
                // in ReadDtmDeviceData.
                deviceData.WriteRequest(this.m_DeviceDataRequestId, dtmData.FdtXml);

                if (this.m_DeviceDataReadPending)
                {
                    this.SetDtmBusyState(true);
                }
            }
            catch (Exception ex)
            {
                this.m_DeviceDataWriteHandler = null;
                this.m_DeviceDataReadPending = false;
                this.m_DeviceDataRequestId = String.Empty;

                throw new MelmeNix.Runtime.Exceptions.DTMDataWriteException(this, this.DtmId, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess022, ex);
            }
        }

        /// <summary>
        /// Returns true only when the DTM accepts the cancel; false means the request is still
        /// pending and its response may still arrive.
        /// </summary>
        public virtual bool CancelDtmDeviceDataOperation()
        {
            // A cancel with nothing pending throws instead of returning false.
            if (!this.m_DeviceDataReadPending)
            {
                throw new System.InvalidOperationException(MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess023);
            }

            //The Dtm has to support device data access.
            Ralronex.Fdt100.IDtmSingleDeviceDataAccess deviceData = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmSingleDeviceDataAccess;

            if (deviceData == null)
            {
                string message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess016;
                throw new DTMFunctionNotSupportedException(this, this.DtmId, message);
            }

            this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess024);
            bool canceled;
            try
            {
                // The cancel request carries the stored id, so the DTM can find the request it
                // belongs to.
                canceled = deviceData.CancelRequest(this.m_DeviceDataRequestId);
            }
            catch (Exception ex)
            {
                // When CancelRequest throws, no handler, flag or id is cleared, so the request
                // still counts as pending.
                throw new DTMException(this, this.DtmId, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess026, ex);
            }

            // A refused cancel is only logged, and all pending state and busy state stay as they
            // are.
            if (!canceled)
            {
                this.LogEvent(LogEventTypeEnum.Informational, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMSingleDataAccess025);
                return false;
            }

            //Reset data members
            this.m_DeviceDataListReadHandler = null;
            // All three handlers are cleared because only one of them can be set, and the others
            // are already null.
            this.m_DeviceDataReadHandler = null;
            this.m_DeviceDataWriteHandler = null;
            this.m_DeviceDataReadPending = false;
            this.m_DeviceDataRequestId = String.Empty;

            //Cancel has been accepted, reset busy-state.
            this.SetDtmBusyState(false);

            return true;
        }

        //These override same methods on DtmFunctions class to handle busy state and call events.

        public override void OnDeviceItemListChanged(string dtmId)
        {
            base.OnDeviceItemListChanged(dtmId);
            if (!this.DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
            {
                string m = String.Format(MelmeNix.DtmRuntime.Fdt1.Resources.RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, MethodBase.GetCurrentMethod().Name, this.DtmData.DeviceTypeInfo.Name);
                this.LogEvent(LogEventTypeEnum.Informational, m);
            }

            ((DTMProxyEvents)this.Events).OnDtmDeviceDataListChanged(this, this.DtmId);
            // Unlike the instance data version, this override also clears busy state after raising
            // OnDtmDeviceDataListChanged, even when no device request is pending.
            this.SetDtmBusyState(false);
        }

        /// <summary>
        /// Delivers an item list response to the handler stored by ReadDtmDeviceDataList, but only
        /// when the response carries the current request id.
        /// </summary>
        public override void OnItemListResponse(string dataRequestId, string dataXml)
        {
            base.OnItemListResponse(dataRequestId, dataXml);

            //Call device data list read handler with dataXml as DtmItemInfoListXml
            DTMDeviceDataListReadHandler readHandler = this.m_DeviceDataListReadHandler;
            // A response with no registered handler, e.g. after a cancel, or to another request id
            // is ignored, and busy state is left as is.
            if (readHandler != null && String.Equals(dataRequestId, this.m_DeviceDataRequestId, StringComparison.OrdinalIgnoreCase))
            {
                try
                {
                    // The handler receives this DTM's id and the wrapped XML; if the handler
                    // throws, the error is logged and not passed back to the DTM.
                    readHandler(this.DtmId, new DTMItemInfoListXml(dataXml));
                }
                catch (Exception ex)
                {
                    //Log as event if call to client generates exception.
                    this.LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
                }
                finally
                {
                    // The finally block clears the state even when the handler throws, so a
                    // failing client cannot leave a request stuck as pending.
                    this.m_DeviceDataListReadHandler = null;
                    this.m_DeviceDataReadPending = false;
                    this.m_DeviceDataRequestId = String.Empty;
                }

                //Reset busy state once the handler has been called
                this.SetDtmBusyState(false);
            }
        }

        /// <summary>
        /// Works like OnItemListResponse but uses the read handler and wraps the XML as an item
        /// list rather than an item info list.
        /// </summary>
        public override void OnReadResponse(string dataRequestId, string dataXml)
        {
            base.OnReadResponse(dataRequestId, dataXml);

            //Call device data read handler with dataXml as DtmItemListXml
            DTMDeviceDataReadWriteHandler readHandler = this.m_DeviceDataReadHandler;
            // Responses arriving without a handler, e.g. after a cancel, or to another request id
            // are dropped.
            if (readHandler != null && String.Equals(dataRequestId, this.m_DeviceDataRequestId, StringComparison.OrdinalIgnoreCase))
            {
                try
                {
                    // If the handler throws, the exception is logged as an Error event, and the
                    // reset and busy clearing below still happen.
                    readHandler(this.DtmId, new DTMItemListXml(dataXml));
                }
                catch (Exception ex)
                {
                    //Log as event if call to client generates exception.
                    this.LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
                }
                finally
                {
                    this.m_DeviceDataReadHandler = null;
                    this.m_DeviceDataReadPending = false;
                    this.m_DeviceDataRequestId = String.Empty;
                }

                //Reset busy state once the handler has been called
                this.SetDtmBusyState(false);
            }
        }

        /// <summary>
        /// Completes a WriteDtmDeviceData request in the same way, handing the XML the DTM returned
        /// to the stored write handler.
        /// </summary>
        public override void OnWriteResponse(string dataRequestId, string dataXml)
        {
            base.OnWriteResponse(dataRequestId, dataXml);

            //Call device data write handler with dataXml as DtmItemListXml
            DTMDeviceDataReadWriteHandler writeHandler = this.m_DeviceDataWriteHandler;
            // Responses arriving without a handler or to another request id are dropped.
            if (writeHandler != null && String.Equals(dataRequestId, this.m_DeviceDataRequestId, StringComparison.OrdinalIgnoreCase))
            {
                try
                {
                    // The write handler receives the returned XML as a DTMItemListXml, the same
                    // wrapper type the read handler receives.
                    writeHandler(this.DtmId, new DTMItemListXml(dataXml));
                }
                catch (Exception ex)
                {
                    //Log as event if call to client generates exception.
                    this.LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
                }
                finally
                {
                    // Clearing the id here makes any later response with the old id fail the match
                    // above, so it is dropped.
                    this.m_DeviceDataWriteHandler = null;
                    this.m_DeviceDataReadPending = false;
                    this.m_DeviceDataRequestId = String.Empty;
                }

                //Reset busy state once the handler has been called
                this.SetDtmBusyState(false);
            }
        }
    }
}
