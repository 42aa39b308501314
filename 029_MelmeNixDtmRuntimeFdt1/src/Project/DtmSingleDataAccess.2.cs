namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using System;
    using System.Runtime.InteropServices;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities.Fdt1;
    using MelmeNix.Runtime.Xml;
    using MelmeNix.DtmRuntime.Fdt1.Resources;
    using Ralronex.Fdt100;

    /// <summary>
    /// Base class for the single-DTM data access layer: synchronous instance data access, and
    /// asynchronous device data access that allows at most one pending request, tracked by
    /// DataAccessBusy and a GUID request id.
    /// </summary>
    internal abstract class DtmSingleDataAccess : DtmFunctions
    {
        protected DtmSingleDataAccess(IBaseAspects aspectContainer)
            : base(aspectContainer)
        {
        }

        /// <summary>
        /// Retrieve DTM instance data (DTM instance data from DTM to Frame).
        /// </summary>
        /// <param name="dtmItemSelections"><see cref="DTMItemSelectionListXml"/> with the list of data identifications.</param>  
        /// <exception cref="ArgumentNullException">
        /// <para> - <paramref name="dtmItemSelections"/> is a null reference</para>
        /// </exception>
        /// <exception cref="DTMFunctionNotSupportedException">DTM does not support this function</exception>
        /// <exception cref="DTMDataReadException">DTM returned an exception or any other error</exception>
        public virtual DTMItemListXml ReadDtmInstanceData(DTMItemSelectionListXml dtmItemSelections)
        {
            if (dtmItemSelections == null)
            {
                throw new ArgumentNullException("dtmItemSelections");
            }

            // Support is detected by a cast on the COM object; a DTM that does not implement the
            // interface gets a not supported exception and is never called.
            IDtmSingleInstanceDataAccess instanceDataAccess = Fdt12XDtmObject as IDtmSingleInstanceDataAccess;
            if (instanceDataAccess == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMSingleDataAccess004);
            }

            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess006);

            string readXml;
            try
            {
                readXml = instanceDataAccess.Read(dtmItemSelections.FdtXml);
            }
            catch (Exception e)
            {
                throw new DTMDataReadException(this, DtmId, DtmContainerResources.DTMSingleDataAccess008, e);
            }

            // A null or empty reply is treated as a failure, because the caller is always handed a
            // parsed item list.
            if (string.IsNullOrEmpty(readXml))
            {
                throw new DTMDataReadException(this, DtmId, DtmContainerResources.DTMSingleDataAccess007);
            }

            return new DTMItemListXml(readXml);
        }

        /// <summary>
        /// Write DTM instance data (DTM instance data from Frame to DTM).
        /// </summary>
        /// <param name="dtmItemSelections"><see cref="DTMItemListXml"/> with the list of data identifications and values.</param> 
        /// <exception cref="ArgumentNullException">
        /// <para> - <paramref name="dtmItemSelections"/> is a null reference</para>
        /// </exception>
        /// <exception cref="DTMFunctionNotSupportedException">DTM does not support this function</exception>
        /// <exception cref="DTMDataWriteException">DTM returned an exception or any other error</exception>
        public virtual DTMItemListXml WriteDtmInstanceData(DTMItemListXml dtmItemSelections)
        {
            if (dtmItemSelections == null)
            {
                throw new ArgumentNullException("dtmItemSelections");
            }

            IDtmSingleInstanceDataAccess instanceDataAccess = Fdt12XDtmObject as IDtmSingleInstanceDataAccess;
            if (instanceDataAccess == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMSingleDataAccess004);
            }

            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess009);

            string writtenXml;
            try
            {
                writtenXml = instanceDataAccess.Write(dtmItemSelections.FdtXml);
            }
            catch (Exception e)
            {
                throw new DTMDataWriteException(this, DtmId, DtmContainerResources.DTMSingleDataAccess011, e);
            }

            // The DTM returns the written items; an empty reply is reported as a write failure,
            // not as success.
            if (string.IsNullOrEmpty(writtenXml))
            {
                throw new DTMDataWriteException(this, DtmId, DtmContainerResources.DTMSingleDataAccess010);
            }

            return new DTMItemListXml(writtenXml);
        }

        /// <summary>
        /// Read the DTM instance data list (instance independent of devices).
        /// </summary>
        /// <returns><see cref="DTMItemInfoListXml"/> with the instance data list.</returns>
        /// <exception cref="DTMDataListReadException">DTM returned an exception or any other error</exception>
        public virtual DTMItemInfoListXml GetDtmInstanceDataList()
        {
            IDtmSingleInstanceDataAccess instanceDataAccess = Fdt12XDtmObject as IDtmSingleInstanceDataAccess;
            if (instanceDataAccess == null)
            {
                LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess004);
                LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess005);
                // A DTM without instance data access is treated as having no instance data: an
                // empty list is returned instead of an exception, unlike the instance read and
                // write methods.
                return new DTMItemInfoListXml(XmlFunctions.CreateEmptyDtmItemInfoListXml());
            }

            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess001);

            string itemListXml;
            try
            {
                itemListXml = instanceDataAccess.GetItemList();
            }
            catch (Exception e)
            {
                throw new DTMDataListReadException(this, DtmId, DtmContainerResources.DTMSingleDataAccess002, e);
            }

            // Unlike the unsupported case, an empty reply from a DTM that does support instance
            // data access counts as a read error.
            if (string.IsNullOrEmpty(itemListXml))
            {
                throw new DTMDataListReadException(this, DtmId, DtmContainerResources.DTMSingleDataAccess002);
            }

            return new DTMItemInfoListXml(itemListXml);
        }

        /// <summary>
        /// This function is the implementation of <see cref="DtmProxyBase.OnInstanceItemListChanged"/>.
        /// </summary>
        /// <param name="instanceId">The id of the DTM instance on which the data changed.</param>
        public override void OnInstanceItemListChanged(string instanceId)
        {
            // Perform base processing
            base.OnInstanceItemListChanged(instanceId);

            // If the message came from a different DTM (it was a system tag)
            if (!DtmId.Equals(instanceId, StringComparison.InvariantCultureIgnoreCase))
            {
                // Report message
                string userMessage = string.Format(ElveLinResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                                   "OnInstanceItemListChanged",
                                                   this.DtmData.DeviceTypeInfo.Name);

                // Log message
                LogEvent(LogEventTypeEnum.Verbose, userMessage);
            }

            // The frame is notified with this proxy's own DtmId, even when the change was reported
            // under another instance id.
            Events.OnDtmInstanceDataListChanged(this, DtmId);
        }

        /// <summary>
        /// Starts an asynchronous operation to read the device instance data list (device instance data available in the DTM) from the device referenced by this DTM.
        /// When the read operation is finished, the device instance data list will be reported asynchronously through the parameter callback.
        /// The call of this operation is asynchronous.
        /// </summary>
        /// <param name="readCallback">Callback routine for the read function.</param>
        /// <exception cref="ArgumentNullException">
        /// <para> - <paramref name="readCallback"/> is a null reference</para>
        /// </exception>
        /// <exception cref="DTMDataListReadException">DTM returned an exception or any other error</exception>
        public virtual void ReadDtmDeviceDataList(DTMDeviceDataListReadHandler readCallback)
        {
            if (readCallback == null)
            {
                throw new ArgumentNullException("readCallback");
            }

            // Only one device data operation may be pending at a time, because the callbacks and
            // the request id are held in single fields shared by list read, read and write.
            if (DataAccessBusy)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMSingleDataAccess012);
            }

            // The callback, busy flag and request id are all set before the DTM is called, because
            // the response handler reads them and may run before the request call returns.
            m_readDeviceInstanceDataListCallback = readCallback;
            DataAccessBusy = true;

            // Create unique identification
            m_deviceDataRequestIdentification = Guid.NewGuid().ToString();

            IDtmSingleDeviceDataAccess deviceDataAccess = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (deviceDataAccess == null)
            {
                LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess016);
                LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess005);

                string itemInfoListXml = XmlFunctions.CreateEmptyDtmItemInfoListXml();
                // When the DTM has no device data access, the request completes at once with an
                // empty item info list through the normal response path, so the callback is still
                // invoked and the busy flag is cleared there.
                OnItemListResponse(m_deviceDataRequestIdentification, itemInfoListXml);
                return;
            }

            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess013);

            try
            {
                deviceDataAccess.ItemListRequest(m_deviceDataRequestIdentification);

                // ItemListRequest may deliver its response synchronously, and that response clears
                // DataAccessBusy; the busy state is raised only if the request is still pending,
                // so a completed request never leaves the DTM reported busy.
                if (DataAccessBusy)
                {
                    base.SetDtmBusyState(true);
                }
            }
            catch (Exception e)
            {
                // The DTM rejected the request, so no response will arrive; the pending state is
                // reset here, otherwise DataAccessBusy would stay set and block every later device
                // data call.
                m_readDeviceInstanceDataListCallback = null;
                DataAccessBusy = false;
                m_deviceDataRequestIdentification = string.Empty;

                throw new DTMDataListReadException(this, DtmId, DtmContainerResources.DTMSingleDataAccess015, e);
            }
        }

        /// <summary>
        /// Starts an asynchronous operation of the device instance data. If the DTM supports more than one DTM the operation can be cancelled via <see cref="CancelDtmDeviceDataOperation"/>.
        /// When the read operation is finished, the retrieved data will be reported asynchronously through the parameter callback (reading operation cancelled or not).
        /// The call of this operation is asynchronous.
        /// </summary>
        /// <param name="itemSelectionXml"><see cref="DTMItemSelectionListXml"/> with the list of items to read.</param> 
        /// <param name="readCallback">Callback routine for the read function.</param>
        /// <exception cref="ArgumentNullException">
        /// <para> - <paramref name="itemSelectionXml"/> is a null reference</para>
        /// <para> - <paramref name="readCallback"/> is a null reference</para>
        /// </exception>
        /// <exception cref="DTMFunctionNotSupportedException">DTM does not support asynchronous device communication</exception>
        /// <exception cref="InvalidDTMStateException">
        ///  DTM is not in online state.
        /// </exception>
        /// <exception cref="DTMDataReadException">DTM returned an exception or any other error</exception>
        public virtual void ReadDtmDeviceData(DTMItemSelectionListXml itemSelectionXml, DTMDeviceDataReadWriteHandler readCallback)
        {
            if (itemSelectionXml == null)
            {
                throw new ArgumentNullException("itemSelectionXml");
            }

            if (readCallback == null)
            {
                throw new ArgumentNullException("readCallback");
            }

            // Shares the single pending slot with the list read and the write; a second request
            // would overwrite the request id the first response belongs to.
            if (DataAccessBusy)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMSingleDataAccess012);
            }

            IDtmSingleDeviceDataAccess deviceDataAccess = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (deviceDataAccess == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMSingleDataAccess016);
            }

            // Relies on the order of the enDTMSmState values: every state ranked below
            // DTM_SM_ONLINE is rejected, and online or any later state is accepted.
            if (DtmState < enDTMSmState.DTM_SM_ONLINE)
            {
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, ElveLinResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
            }

            m_readDeviceInstanceDataCallback = readCallback;
            DataAccessBusy = true;

            // Create unique identification
            m_deviceDataRequestIdentification = Guid.NewGuid().ToString();

            // Log event
            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess017);

            try
            {
                deviceDataAccess.ReadRequest(m_deviceDataRequestIdentification, itemSelectionXml.FdtXml);

                // Same as for the item list request: a synchronous response has already cleared
                // DataAccessBusy, and the busy state must not be raised afterwards.
                if (DataAccessBusy)
                {
                    base.SetDtmBusyState(true);
                }
            }
            catch (Exception e)
            {
                // No response will follow a failed request, so the callback, busy flag and request
                // id are cleared before rethrowing.
                m_readDeviceInstanceDataCallback = null;
                DataAccessBusy = false;
                m_deviceDataRequestIdentification = string.Empty;

                throw new DTMDataReadException(this, DtmId, DtmContainerResources.DTMSingleDataAccess019, e);
            }
        }

        /// <summary>
        /// Write asynchronously the retrieved DTM device instance data (DTM device instance data from Frame to the device referenced by the DTM).
        /// When the write operation is finished, the device instance data will be reported asynchronously through the parameter callback (reading operation cancelled or not).
        /// If <see cref="CancelDtmDeviceDataOperation"/> is not supported by the DTM it is the DTM's responsibility to cancel the write operation in case of a DTM shut down request.
        /// </summary>
        /// <param name="writeData"><see cref="DTMItemListXml"/> with the list of items to write.</param> 
        /// <param name="writeCallback">Callback routine for the write function.</param>
        /// <exception cref="ArgumentNullException">
        /// <para> - <paramref name="writeData"/> is a null reference</para>
        /// <para> - <paramref name="writeCallback"/> is a null reference</para>
        /// </exception>
        /// <exception cref="DTMFunctionNotSupportedException">DTM does not support this function</exception>
        /// <exception cref="InvalidDTMStateException">
        ///  DTM is not in online state.
        /// </exception>
        /// <exception cref="DTMDataWriteException">DTM returned an exception or any other error</exception>
        public virtual void WriteDtmDeviceData(DTMItemListXml writeData, DTMDeviceDataReadWriteHandler writeCallback)
        {
            if (writeData == null)
            {
                throw new ArgumentNullException("writeData");
            }

            if (writeCallback == null)
            {
                throw new ArgumentNullException("writeCallback");
            }

            if (DataAccessBusy)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMSingleDataAccess012);
            }

            IDtmSingleDeviceDataAccess deviceDataAccess = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (deviceDataAccess == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMSingleDataAccess016);
            }

            if (DtmState < enDTMSmState.DTM_SM_ONLINE)
            {
                throw new InvalidDTMStateException(this, DtmId, ExternalDtmState, ElveLinResources.InvalidDtmStateExceptionDtmNeedsToBeOnline);
            }

            m_writeDeviceInstanceDataCallback = writeCallback;
            DataAccessBusy = true;

            // Create unique identification
            m_deviceDataRequestIdentification = Guid.NewGuid().ToString();

            // Log event
            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess020);

            try
            {
                deviceDataAccess.WriteRequest(m_deviceDataRequestIdentification, writeData.FdtXml);

                // A write response delivered during WriteRequest has already cleared
                // DataAccessBusy; the busy state is raised only for a request still in flight.
                if (DataAccessBusy)
                {
                    base.SetDtmBusyState(true);
                }
            }
            catch (Exception e)
            {
                // Resets the pending write so the next device data call is not rejected as busy.
                m_writeDeviceInstanceDataCallback = null;
                DataAccessBusy = false;
                m_deviceDataRequestIdentification = string.Empty;

                throw new DTMDataWriteException(this, DtmId, DtmContainerResources.DTMSingleDataAccess022, e);
            }
        }

        /// <summary>
        /// Cancel the current DTM device data operation (read or write).
        /// In case of a write, it should be responsibility of the DTM to restore the previous device data.
        /// </summary>
        /// <returns><code>true</code> if the DTM device data operation could be successfully cancelled, else <code>false</code>.</returns> 
        /// <exception cref="InvalidOperationException">No data operation is in progress.</exception>
        /// <exception cref="DTMFunctionNotSupportedException">DTM does not support this function</exception>
        /// <exception cref="DTMException">DTM returned an exception or any other error</exception>
        public virtual bool CancelDtmDeviceDataOperation()
        {
            if (!DataAccessBusy)
            {
                throw new InvalidOperationException(DtmContainerResources.DTMSingleDataAccess023);
            }

            IDtmSingleDeviceDataAccess deviceDataAccess = Fdt12XDtmObject as IDtmSingleDeviceDataAccess;
            if (deviceDataAccess == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMSingleDataAccess016);
            }

            LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess024);

            bool cancelled;
            try
            {
                // The id passed is the one stored when the pending request started, so the DTM can
                // match the cancel to that request.
                cancelled = deviceDataAccess.CancelRequest(m_deviceDataRequestIdentification);
            }
            catch (Exception e)
            {
                throw new DTMException(this, DtmId, DtmContainerResources.DTMSingleDataAccess026, e);
            }

            // If the DTM refuses the cancel, the pending state is kept unchanged, so the original
            // response can still complete the operation and invoke its callback.
            if (!cancelled)
            {
                LogEvent(LogEventTypeEnum.Verbose, DtmContainerResources.DTMSingleDataAccess025);
                return false;
            }

            // Clean up data
            this.m_readDeviceInstanceDataListCallback = null;
            // All three callbacks are cleared, because the pending operation may be of any kind; a
            // late response then finds a null callback and returns without action.
            this.m_readDeviceInstanceDataCallback = null;
            this.m_writeDeviceInstanceDataCallback = null;
            DataAccessBusy = false;
            this.m_deviceDataRequestIdentification = string.Empty;

            // Report busy (new state)
            SetDtmBusyState(false);

            return true;
        }

        /// <summary>
        /// Implements <see cref="DtmProxyBase.OnDeviceItemListChanged"/>.
        /// </summary>
        /// <param name="deviceId">The id of the device with the changed data</param>
        public override void OnDeviceItemListChanged(string deviceId)
        {
            // Perform base processing
            base.OnDeviceItemListChanged(deviceId);

            // If the message came from a different DTM (it was a system tag)
            if (!DtmId.Equals(deviceId, StringComparison.InvariantCultureIgnoreCase))
            {
                // Report message
                string userMessage = string.Format(ElveLinResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                                   "OnDeviceItemListChanged",
                                                   this.DtmData.DeviceTypeInfo.Name);

                // Log message
                LogEvent(LogEventTypeEnum.Verbose, userMessage);
            }

            // The list change is forwarded with this proxy's DtmId, whatever device id was
            // reported.
            Events.OnDtmDeviceDataListChanged(this, DtmId);

            // The busy state is reported as cleared here even if a device data request is still
            // pending; DataAccessBusy itself is left unchanged.
            SetDtmBusyState(false);
        }

        /// <summary>
        /// Implements <see cref="DtmProxyBase.OnItemListResponse"/>.
        /// </summary>
        public override void OnItemListResponse(string requestIdentification, string itemListXml)
        {
            // Perform base processing
            base.OnItemListResponse(requestIdentification, itemListXml);

            // Process the callback
            DTMDeviceDataListReadHandler callback = m_readDeviceInstanceDataListCallback;
            // A null callback means no list read is pending, either because it was cancelled or
            // because the response arrived twice; the response is ignored and the busy state is
            // left untouched.
            if (callback == null)
            {
                return;
            }

            try
            {
                // Call delegate
                callback(DtmId, new DTMItemInfoListXml(itemListXml));
            }
            catch (Exception e)
            {
                // Log event
                LogEvent(LogEventTypeEnum.Error, e.Message, e);
            }
            finally
            {
                // The clean-up runs in finally, so an exception thrown by the caller's callback,
                // which is only logged, still frees the slot for the next operation.
                this.m_readDeviceInstanceDataListCallback = null;
                DataAccessBusy = false;
                this.m_deviceDataRequestIdentification = string.Empty;
            }

            // Device is no longer busy
            SetDtmBusyState(false);
        }

        /// <summary>
        /// Implements <see cref="DtmProxyBase.OnReadResponse"/>.
        /// </summary>
        public override void OnReadResponse(string requestIdentification, string deviceDataXml)
        {
            // Perform base processing
            base.OnReadResponse(requestIdentification, deviceDataXml);

            // Process the callback
            DTMDeviceDataReadWriteHandler readCallBack = m_readDeviceInstanceDataCallback;
            // With no read pending, or for a response to another request, the response is dropped
            // and the busy state is not changed.
            if (readCallBack == null || !string.Equals(requestIdentification, m_deviceDataRequestIdentification, StringComparison.Ordinal))
            {
                return;
            }

            try
            {
                // Call delegate
                readCallBack(DtmId, new DTMItemListXml(deviceDataXml));
            }
            catch (Exception e)
            {
                // Log event
                LogEvent(LogEventTypeEnum.Error, e.Message, e);
            }
            finally
            {
                // The pending read is always released, even when the callback throws.
                this.m_readDeviceInstanceDataCallback = null;
                DataAccessBusy = false;
                this.m_deviceDataRequestIdentification = string.Empty;
            }

            // Device is no longer busy
            SetDtmBusyState(false);
        }

        /// <summary>
        /// Implements <see cref="DtmProxyBase.OnWriteResponse"/>.
        /// </summary>
        public override void OnWriteResponse(string requestIdentification, string deviceDataXml)
        {
            // Perform base processing
            base.OnWriteResponse(requestIdentification, deviceDataXml);

            // Process the callback
            DTMDeviceDataReadWriteHandler writeCallBack = m_writeDeviceInstanceDataCallback;
            // With no write pending, the response is dropped and the busy state is not changed.
            if (writeCallBack == null)
            {
                return;
            }

            try
            {
                // Call delegate
                writeCallBack(DtmId, new DTMItemListXml(deviceDataXml));
            }
            catch (Exception e)
            {
                // Log event
                LogEvent(LogEventTypeEnum.Error, e.Message, e);
            }
            finally
            {
                // The pending write is always released, even when the callback throws.
                this.m_writeDeviceInstanceDataCallback = null;
                DataAccessBusy = false;
                this.m_deviceDataRequestIdentification = string.Empty;
            }

            // Device is no longer busy
            SetDtmBusyState(false);
        }
    }
}
