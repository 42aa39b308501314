using System;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Xml;
#pragma warning disable 618

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// Acts as a base class for the DTM wrapper in the runtime frame which supports the single data access mode. 
    /// Host and DTM can create and change data on their own. There is no synchronisation needed.
    /// When the host wants to access to the parameters of the device the DTM will provide them. 
    /// If the device is off-line the DTM will fetch the parameters from the device before. 
    /// The DTM will provide the UI for the host's GetParameterDataForDevice and SetParameterDataForDevice function.
    /// In such DTMs the PerformDeviceIdentification method does only check the driver and correctness 
    /// of the communication properties but does not set or change them. 
    /// The handling of the communication is part of the DTM.
    /// For implementation details please refer to the FDT specification.
    /// </summary>
    internal abstract class DtmSingleDataAccess : DtmFunctions
    {
        #region Class Attributes

        /// <summary>
        /// Indicates whether an asynchronous device communication operation is active.
        /// </summary>
        private bool _singleDeviceDataActive;

        /// <summary>
        /// Invoke id for the actual device communication operation.
        /// </summary>
        private string _singleDeviceDataInvokeId;

        /// <summary>
        /// Instance reference for an active asynchronous call to <see cref="ReadDtmDeviceDataList"/>.
        /// </summary>
        private DTMDeviceDataListReadHandler _deviceDataListReadCallback;

        /// <summary>
        /// Instance reference for an active asynchronous call to <see cref="ReadDtmDeviceData"/>.
        /// </summary>
        private DTMDeviceDataReadWriteHandler _deviceDataReadCallback;

        /// <summary>
        /// Instance reference for an active asynchronous call to <see cref="WriteDtmDeviceData"/>.
        /// </summary>
        private DTMDeviceDataReadWriteHandler _deviceDataWriteCallback;

        #endregion

        #region Object Lifecycle

        protected DtmSingleDataAccess(BaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        #endregion

        #region Methods

        #region Functions for instance data exchange

        /// <summary>
        /// Returns the device data requested via “item selection list”. This function is typically used 
        /// when the host was activated the leave offline functionality (which prepares the device for a configurations by calling CloseCommunicationChannel) 
        /// and wants to get these device parameters for this configurations. The driver will return the current device parameter sets.
        /// </summary>
        /// <param name="itemSelectionList">Instance of <see cref="DTMItemSelectionListXml"/> which consists of a collection of unique item identifiers.
        /// Every item identifier represents one device data item</param>
        /// <returns>Instance of <see cref="DTMItemListXml"/> which consists of a collection of item identifier, value, error state and user warnings at least cover accuracy and out of range problems.</returns>
        public virtual DTMItemListXml ReadDtmInstanceData(DTMItemSelectionListXml itemSelectionList)
        {
            if (itemSelectionList == null)
            {
                throw new ArgumentNullException("itemSelectionList");
            }

            // Check if the fdt 1.2 interface is supported
            var fdt12Interface = Fdt12XDtmObject as IDtmSingleInstanceDataAccess;
            // Instance data access needs the FDT 1.2 interface; its absence is an error here,
            // unlike the list query, which returns empty.
            if (fdt12Interface == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess004);
            }

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess006);

            // Call the function on the dtm object
            string dtmItemListFdt; // dtm returns a string with the XML fdt12 GDD data.
            DTMItemListXml dtmItemList;
            try
            {
                dtmItemListFdt = fdt12Interface.Read(itemSelectionList.FdtXml);
            }
            catch (Exception ex)
            {
                throw new DTMDataReadException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess008, ex);
            }

            // Check for empty reply
            if (string.IsNullOrEmpty(dtmItemListFdt))
            {
                throw new DTMDataReadException(this, DtmId, DTMContainerResources.DTMSingleDataAccess007);
            }

            // Create the base instance for the return value.
            dtmItemList = new DTMItemListXml(dtmItemListFdt);

            return dtmItemList;
        }

        /// <summary>
        /// Changes the device parameter in the driver according to <see cref="DTMItemListXml"/>.
        /// This function is typically used when the host was activated the leave offline functionality 
        /// (which prepares the device for a configurations by calling CloseCommunicationChannel) 
        /// and wants to get these device parameters for this configurations. 
        /// The driver will attempt to write the device parameter sets delivered.
        /// </summary>
        /// <param name="itemList">Device configuration which will be written</param>
        /// <returns>A readback list of the set values from the device</returns>
        public virtual DTMItemListXml WriteDtmInstanceData(DTMItemListXml itemList)
        {
            if (itemList == null)
            {
                throw new ArgumentNullException("itemList");
            }

            // Check if the fdt 1.2 interface is supported
            var fdt12Interface = Fdt12XDtmObject as IDtmSingleInstanceDataAccess;
	        if (fdt12Interface == null)
	        {
	            throw new DTMFunctionNotSupportedException(
	                this, DtmId, DTMContainerResources.DTMSingleDataAccess004);
	        }

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess009);

            // Call the function on the dtm object
	        string dtmItemListFdt; // dtm returns a string with the XML fdt12 GDD data.
	        DTMItemListXml dtmItemList;
	        try
	        {
	            dtmItemListFdt = fdt12Interface.Write(itemList.FdtXml);
	        }
	        catch (Exception ex)
	        {
	            throw new DTMDataWriteException(this, DtmId, DTMContainerResources.DTMSingleDataAccess011, ex);
	        }

            // Check for empty reply
	        if (string.IsNullOrEmpty(dtmItemListFdt))
	        {
                throw new DTMDataWriteException(this, DtmId, DTMContainerResources.DTMSingleDataAccess010);
	        }

	        // Create the instance for the return value.
	        dtmItemList = new DTMItemListXml(dtmItemListFdt);

	        return dtmItemList;
        }

        /// <summary>
        /// Returns all predefined device data informations provided by the driver.
        /// </summary>
        /// <returns>List of <see cref="DTMItemInfoListXml"/> containing all device data informations
        /// for the instance.</returns>
		public virtual DTMItemInfoListXml GetDtmInstanceDataList()
		{
			// Check if the fdt 1.2 interface is supported
			var fdt12Interface = Fdt12XDtmObject as IDtmSingleInstanceDataAccess;
		    // A DTM without the interface yields an empty item info list instead of an error.
		    if (fdt12Interface == null)
		    {
		        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess004);

		        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess005);

                // Create an empty Xml string.
                string emptyItemList = XmlFunctions.CreateEmptyDtmItemInfoListXml();

                return new DTMItemInfoListXml(emptyItemList);
            }

			LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess001);

			  // Call the GetItemList function on the dtm object
                string itemListFdt; // dtm returns a string with the XML fdt12 GDD data.
                try
                {
                    itemListFdt = fdt12Interface.GetItemList();
                }
                catch (Exception ex)
                {
                    throw new DTMDataListReadException(
                        this, DtmId, DTMContainerResources.DTMSingleDataAccess002, ex);
                }

                // Check for empty reply
                if (string.IsNullOrEmpty(itemListFdt))
                {
                    throw new DTMDataListReadException(
                        this, DtmId, DTMContainerResources.DTMSingleDataAccess002);
                }

                // Create the instance for the return value.
                DTMItemInfoListXml dtmItemInfoList = new DTMItemInfoListXml(itemListFdt);

	            return dtmItemInfoList;
		}

        /// <summary>
        /// Indicates that a device data item(s) of the device instance has changed.
        /// </summary>
        /// <param name="systemTag">System tag of the device type.</param>
        public override void OnInstanceItemListChanged(String systemTag)
        {
            // Check the system tag.
            base.OnInstanceItemListChanged(systemTag);

            // In this case only a notification from the own DTM is valid.
            if (DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase) == false)
            {
                string message = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                               "OnInstanceItemListChanged", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
            }

            // Call the proxy object which fires the event to the host.
            Events.OnDtmInstanceDataListChanged(this, DtmId);
        }

        #endregion

        #region Functions for device data exchange

        /// <summary>
        /// This function starts and returns an asynchronous request for all item definitions of a driver from a device instance.
        /// </summary>
        /// <param name="callback">Callback handler that is called either result available or a cancel request is called
        /// triggering the expected response however being empty.</param>
        public virtual void ReadDtmDeviceDataList(DTMDeviceDataListReadHandler callback)
        {
            // Check parameter
            if (callback == null)
            {
                throw new ArgumentNullException("callback");
            }

            // Check whether some kind of device communication is active already and
            // prevent a new operation from being done here.
            if (_singleDeviceDataActive)
            {
                throw new InvalidOperationException(DTMContainerResources.DTMSingleDataAccess012);
            }

            // Save the call back object and generate the invoke Id.
            _deviceDataListReadCallback = callback;
            _singleDeviceDataActive = true;
            // The flag and invoke id are set before the DTM call because the DTM may answer
            // synchronously, and the response handlers match against and clear this state.
            _singleDeviceDataInvokeId = Guid.NewGuid().ToString();

            // *** Call the DTM ***

            // Check if the fdt 1.2 interface is supported
            var fdt12Interface = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
			// Without the FDT 1.2 interface the request still completes: an empty item list is
			// delivered through the normal response path, so the callback fires and the active
			// state is reset.
			if (fdt12Interface == null)
			{
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess016);

			    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess005);

                // Create an empty Xml string.
                string emptyItemList = XmlFunctions.CreateEmptyDtmItemInfoListXml();

                // Generate a response for the host.
			    OnItemListResponse(_singleDeviceDataInvokeId, emptyItemList);

                return;
			}

            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess013);

            // Call the DTM function
		    try
			{
                fdt12Interface.ItemListRequest(_singleDeviceDataInvokeId);

                // Inform the host that the DTM is busy.
                if (_singleDeviceDataActive)
                {
                    SetDtmBusyState(true);
                }
			}
            catch (Exception ex)
			{
                // Something went wrong
                _deviceDataListReadCallback = null;
                _singleDeviceDataActive = false;
                _singleDeviceDataInvokeId = string.Empty;

                throw new DTMDataListReadException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess015, ex);
			}
        }

        /// <summary>
        /// This function starts and returns an asynchronous request to read specified device data from the device instance.
        /// The response includes both - parameters and methods. The driver returns current device parameters and and the result
        /// of the method execution.
        /// </summary>
        /// <param name="itemSelectionList">Device data items to be read</param>
        /// <param name="callback">Callback handler that is called either result available or a cancel request is called
        /// triggering the expected response however being empty.</param>
        public virtual void ReadDtmDeviceData(DTMItemSelectionListXml itemSelectionList, DTMDeviceDataReadWriteHandler callback)
        {
            // Check parameter
            if (itemSelectionList == null)
            {
                throw new ArgumentNullException("itemSelectionList");
            }
            if (callback == null)
            {
                throw new ArgumentNullException("callback");
            }

            // Check whether some kind of device communication is active already and
            // prevent a new operation from being done here.
            if (_singleDeviceDataActive)
            {
                throw new InvalidOperationException(DTMContainerResources.DTMSingleDataAccess012);
            }

            // Check if the fdt 1.2 interface is supported
            var fdt12Interface = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (fdt12Interface == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess016);
            }

            // Check for the right state
            if (DtmState < DTM_STATE.OnLine)
            {
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, 
                    RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
            }

            // Save the call back object and generate the invoke Id.
            _deviceDataReadCallback = callback;
            _singleDeviceDataActive = true;
            _singleDeviceDataInvokeId = Guid.NewGuid().ToString();

            // *** Call the DTM ***
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess017);

            // Call the DTM function
            try
            {
                fdt12Interface.ReadRequest(_singleDeviceDataInvokeId, itemSelectionList.FdtXml);

                // Inform the host that the DTM is busy.
                if (_singleDeviceDataActive)
                {
                    SetDtmBusyState(true);
                }
            }
            catch (Exception ex)
            {
                // Something went wrong
                _deviceDataReadCallback = null;
                _singleDeviceDataActive = false;
                _singleDeviceDataInvokeId = string.Empty;

                throw new DTMDataReadException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess019, ex);
            }
        }

        /// <summary>
        /// This function starts and returns an asynchronous request to write specified device data from the device instance.
        /// The write method includes for parameters and methods. The driver attempts to write device parameters and
        /// perform the method execution.
        /// </summary>
        /// <param name="itemList">Device data item to be written. Normally all device data items are given to the driver
        /// since they contain also current information about allowed value range (depending on the conditions enumeration item constraints) 
        /// for the host. </param>
        /// <param name="callback">Callback handler that is called either result available or a cancel request is called
        /// triggering the expected response however being empty.</param>
        public virtual void WriteDtmDeviceData(DTMItemListXml itemList, DTMDeviceDataReadWriteHandler callback)
        {
            // Check parameter
            if (itemList == null)
            {
                throw new ArgumentNullException("itemList");
            }
            if (callback == null)
            {
                throw new ArgumentNullException("callback");
            }

            // Check whether some kind of device communication is active already and
            // prevent a new operation from being done here.
            if (_singleDeviceDataActive)
            {
                throw new InvalidOperationException(DTMContainerResources.DTMSingleDataAccess012);
            }

            // Check if the fdt 1.2 interface is supported
            var fdt12Interface = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (fdt12Interface == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess016);
            }

            // Check for the right state
            if (DtmState < DTM_STATE.OnLine)
            {
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState,
                    RuntimeFrameResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
            }

            // Save the call back object and generate the invoke Id.
            _deviceDataWriteCallback = callback;
            _singleDeviceDataActive = true;
            _singleDeviceDataInvokeId = Guid.NewGuid().ToString();

            // *** Call the DTM ***
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess020);

            // Call the DTM function
            try
            {
                fdt12Interface.WriteRequest(_singleDeviceDataInvokeId, itemList.FdtXml);

                // Inform the host that the DTM is busy.
                if (_singleDeviceDataActive)
                {
                    SetDtmBusyState(true);
                }
            }
            catch (Exception ex)
            {
                // Rolls back pending state so the next request is accepted after a failed write
                // call.
                _deviceDataWriteCallback = null;
                _singleDeviceDataActive = false;
                _singleDeviceDataInvokeId = string.Empty;

                throw new DTMDataWriteException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess022, ex);
            }
        }

        /// <summary>
        /// Cancels an asynchronous read or write request.
        /// </summary>
        /// <returns><c>true</c> if the cancel was successful, otherwise <c>false</c>.</returns>
        /// <remarks><c>False</c> is returned if the request could not be canceled because it is already finished
        /// or if it is not supported by the <see cref="DtmSingleDataAccess"/>.</remarks>
        public virtual bool CancelDtmDeviceDataOperation()
        {
            // Check whether there is an active device communication currently.
            if (_singleDeviceDataActive == false)
            {
                throw new InvalidOperationException(DTMContainerResources.DTMSingleDataAccess023);
            }

            // Check if the fdt 1.2 interface is supported
            var fdt12Interface = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (fdt12Interface == null)
            {
                throw new DTMFunctionNotSupportedException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess016);
            }

            // Call the DTM
            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess024);
            bool ok;
            try
            {
                // The DTM decides whether the request can still be cancelled; a false result
                // leaves the operation active and its callback pending.
                ok = fdt12Interface.CancelRequest(_singleDeviceDataInvokeId);
            }
            catch (Exception ex)
            {
                // Something went wrong
                throw new DTMException(
                    this, DtmId, DTMContainerResources.DTMSingleDataAccess026, ex);
            }

            // Nothing is reset here, because the DTM may still deliver a response for this invoke
            // id.
            if (!ok)
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMSingleDataAccess025);
                return false;
            }

            // Clean up after the request was canceled.
            _deviceDataListReadCallback = null;
            _deviceDataReadCallback = null;
            _deviceDataWriteCallback = null;
            _singleDeviceDataActive = false;
            _singleDeviceDataInvokeId = string.Empty;

            // Set the state of the DTM to idle.
            SetDtmBusyState(false);

            return true;
        }

        /// <summary>
        /// Indicates that a device data item(s) can have other value - which means that the host should update the user interface if necessary.
        /// </summary>
        /// <param name="systemTag">System tag of a device type. </param>
        public override void OnDeviceItemListChanged(String systemTag)
        {
            // Check the system tag.
            base.OnDeviceItemListChanged(systemTag);

            // In this case only a notification from the own DTM is valid.
            if (DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase) == false)
            {
                string message = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                               "OnDeviceItemListChanged", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
            }

            // Call the proxy object which fires the event to the host.
            Events.OnDtmDeviceDataListChanged(this, DtmId);

            // Busy is cleared on every list-changed notification, including one that arrives while
            // a request is still pending.
            SetDtmBusyState(false);
        }

        /// <summary>
        /// Generates an asynchronous response for the <see cref="ReadDtmDeviceDataList"/> function.
		/// </summary>
        /// <param name="invokeId">A unique value assigned by the FDT for the call</param>
        /// <param name="response">List of <see cref="DTMItemInfoListXml"/>.</param>
        public override void OnItemListResponse(string invokeId, string response)
        {
            // Call base function (which checks the parameters)
            base.OnItemListResponse(invokeId, response);

            // Check whether we have an active callback on file
            DTMDeviceDataListReadHandler handler = _deviceDataListReadCallback;
            if (handler == null || !string.Equals(invokeId, _singleDeviceDataInvokeId, StringComparison.OrdinalIgnoreCase))
            {
                return;
            }

            // Call the callback
            try
            {
                handler(DtmId, new DTMItemInfoListXml(response));
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
            }
            finally
            {
                // Clean up after an asynchronous response from the DTM.
                _deviceDataListReadCallback = null;
                _singleDeviceDataActive = false;
                _singleDeviceDataInvokeId = string.Empty;
            }

            // Set the state of the DTM to idle.
            SetDtmBusyState(false);
        }

        /// <summary>
        /// Generates an asynchronous response for the <see cref="ReadDtmDeviceData"/> function.
        /// </summary>
        /// <param name="invokeId">A unique value assigned by the FDT for the call</param>
        /// <param name="response">List of <see cref="DTMItemListXml"/>.</param>
        public override void OnReadResponse(string invokeId, string response)
        {
            // Call base function (which checks the parameters)
            base.OnReadResponse(invokeId, response);

            // Check whether we have an active callback on file
            DTMDeviceDataReadWriteHandler handler = _deviceDataReadCallback;
            if (handler == null || !string.Equals(invokeId, _singleDeviceDataInvokeId, StringComparison.OrdinalIgnoreCase))
            {
                return;
            }

            // Call the callback
            try
            {
                handler(DtmId, new DTMItemListXml(response));
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
            }
            finally
            {
                // Clean up after an asynchronous response from the DTM.
                _deviceDataReadCallback = null;
                _singleDeviceDataActive = false;
                _singleDeviceDataInvokeId = string.Empty;
            }

            // Set the state of the DTM to idle.
            SetDtmBusyState(false);
        }

        /// <summary>
        /// Generates an asynchronous response for the <see cref="WriteDtmDeviceData"/> function.
        /// </summary>
        /// <param name="invokeId">A unique value assigned by the FDT for the call</param>
        /// <param name="response">List of <see cref="DTMItemListXml"/>.</param>
        public override void OnWriteResponse(string invokeId, string response)
        {
            // Call base function (which checks the parameters)
            base.OnWriteResponse(invokeId, response);

            // Check whether we have an active callback on file
            DTMDeviceDataReadWriteHandler handler = _deviceDataWriteCallback;
            if (handler == null || !string.Equals(invokeId, _singleDeviceDataInvokeId, StringComparison.OrdinalIgnoreCase))
            {
                return;
            }

            // Call the callback
            try
            {
                handler(DtmId, new DTMItemListXml(response));
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
            }
            finally
            {
                // Clean up after an asynchronous response from the DTM.
                _deviceDataWriteCallback = null;
                _singleDeviceDataActive = false;
                _singleDeviceDataInvokeId = string.Empty;
            }

            // Set the state of the DTM to idle.
            SetDtmBusyState(false);
        }

        #endregion

        #endregion
    }
}
