using System;
using System.IO;
using System.Windows.Forms;
using System.Xml;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.DtmRuntime.Data;
using MelmeNix.DtmRuntime.Fdt1.Project.Internal;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.DtmRuntime.Fdt1.Persistence;

using Ralronex.Fdt100;
using Ralronex.COMInterop;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    abstract class DtmPersistenceFdt1 : DtmContainerBaseFdt1
    {
        #region Construction and Destruction
        /// <summary>
        /// The handler is created here so it exists before any save request can arrive.
        /// </summary>
        protected DtmPersistenceFdt1(IBaseAspects @as) : base(@as)
        {
            // Construct the handler that saves the dataset on request.
            _saveRequestHandler = new Fdt1DtmSaveRequestHandler(InvokePersistSave);
        }

        /// <summary>
        /// The finalizer may run on the finalizer thread after partial construction or disposal, so
        /// every exception is swallowed to keep it from ending the process.
        /// </summary>
        ~DtmPersistenceFdt1()
        {
            try
            {
                // Unregister from any event sinks on the DTM data
                UnregisterFromDtmDataEvents();
            }
            catch (Exception) { }
        }

        #endregion

        #region Fields

        /// <summary>
        /// When dispose is called, we set this to true so that we know not to
        /// ask the DTM for any more information.
        /// </summary>
        bool _isDisposing = false;

        /// <summary>
        /// This counter keeps incrementing while we are in OnParameterChanged
        /// and while calling Trigger...(). We use this to signal those other
        /// reactions thereof that come back to us that we are already 
        /// tracking it and do not need to spend much more time setting it.
        /// </summary>
        int _onParameterChangedCntr = 0;

        /// <summary>
        /// Track if there have been any data conflicts or unlocks of the
        /// data, you will need to restart to see data changes by other users.
        /// </summary>
        bool _hasNewData = false;


        /// <summary>
        /// Stores the delegate object to handle save requests.
        /// </summary>
        Fdt1DtmSaveRequestHandler _saveRequestHandler;

        #endregion

        #region Properties

        /// <summary>
        /// Keeps track of whether we can operate on the records or not.
        /// </summary>
        protected bool IsDisposing
        {
            get { return _isDisposing; }
            set { _isDisposing = value; }
        }

        #endregion

        #region Overrides of DtmContainerBaseFdt1

        /// <summary>
        /// Raised when a parameter value changes.
        /// </summary>
        public override void OnParameterChanged(string systemTag, string portParameterTag)
        {
            // Check the system tag
            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                // Note: This should never happen, because the tag is used to pass in the parameter
                // tag. The FDT object is expected to know its device name it is running, so we can use this here.
                string msg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "IDtmEvents::OnParameterChanged", DtmData.DeviceTypeInfo.Name);
                // A mismatched tag is only logged, and processing goes on for this container.
                LogEvent(LogEventTypeEnum.Info, msg);
            }

            // If we are currently disposing or have already disposed, we must not trigger
            // any events anymore -- it could cause null pointer exceptions.
            if (DtmData == null)
                return;

            if (IsDisposing)
                return;

            // Ignore changes e.g. while the DTM is being opened.
            if (DtmState < DTMStateMachineEnum.Opened)
                return;

            // We may not be called/re/triggered too many times, otherwise we will
            // cause a stack overflow error.
            if (_onParameterChangedCntr > 3)
                return;

            // The counter is incremented inside the try and decremented in finally, so the depth
            // stays balanced even when the base call or the triggers throw. Re-entrant calls from
            // TriggerDataChangedEvent, the parent notice or the raised event come back through
            // this method and are cut off once the depth passes 3, which allows at most four
            // nested levels.
            try
            {
                // Track the nesting depth of this call.
                _onParameterChangedCntr++;

                #region Verify that some syncing conditions match up with the DTM/OEM logic
                base.OnParameterChanged(systemTag, portParameterTag);
                #endregion

                // If a conflict was detected, or the data was changed, everything
                // will be slow. This is ok, since no writing is normally occurring
                // anyway, so we just stop this thing from spinning out of control.
                if (_hasNewData)
                {
                    LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence035);
                    return;
                }

                // Catching any errors so that the app doesn't crash
                try
                {
                    // Trigger DTMs OnDataChange event (we are starting with the child)
                    DtmData.TriggerDataChangedEvent("DtmOnParameterChanged",
                        portParameterTag);

                    // Forward event to container, so they can subscribe to it
                    DtmContainerManagerFdt1.SendParameterChangedToParent(this.SystemTag);

                    // Inform parent of change
                    RaiseDtmParameterChangedEvent();
                }
                catch (Exception e)
                {
                    LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMPersistence012, e);
                }
            }
            finally
            {
                // Get the counter back to normal values.
                _onParameterChangedCntr--;
            }
        }

        /// <summary>
        /// Requests the DTM to lock the DTM's dataset.
        /// </summary>
        public override bool LockDataSet(string systemTag)
        {
            base.LockDataSet(systemTag);

            // This check runs after the base call. DtmData is dereferenced in the message before
            // the null check further down.
            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                // Note: This should never happen, because the tag is used to pass in the parameter
                // tag. The FDT object is expected to know its device name it is running, so we can use this here.
                string msg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "IFdtBase::LockDataSet", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, msg);
            }

#region DO NOT REMOVE
            // Verify that there haven't been any unlocks / changes -- this is necessary to improve
            // robustness for the data set changing while the DTM was offline (e.g. like when a new
            // DTM version is installed while the container is running)
            if (DtmData == null)
                return true;
#endregion

            // After an unlock whose synchronization failed without a dispose, the stored data no
            // longer matches what this DTM holds, so the lock is refused rather than letting the
            // DTM edit stale data.
            if (_hasNewData)
            {
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence035);
                return false;
            }

            // Catching any errors so that the application doesn't crash
            try
            {
                UserInformation AlreadyLockedBy;

                // AlreadyLockedBy is not used; a lock held by another user shows up only as a
                // false return or a lock exception.
                if (DtmData.Lock(out AlreadyLockedBy))
                    return true;
                else
                    return false;
            }
            catch (DBAdapterRecordLockException)
            {
                // A record already locked elsewhere is an expected outcome. It is logged as
                // information and refused, not thrown.
                LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence036);
                return false;
            }

        }

        /// <summary>
        /// Requests the DTM to unlock the DTM's dataset.
        /// </summary>
        public override bool UnlockDataSet(string systemTag)
        {
            base.UnlockDataSet(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                // Note: This should never happen, because the tag is used to pass in the parameter
                // tag. The FDT object is expected to know its device name it is running, so we can use this here.
                string msg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "IFdtBase::UnlockDataSet", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, msg);
            }

#region DO NOT REMOVE
            // Verify that there haven't been any unlocks / changes -- this is necessary to improve
            // robustness for the data set changing while the DTM was offline (e.g. like when a new
            // DTM version is installed while the container is running)
            if (DtmData == null)
                return true;
#endregion

            // Same rule as in LockDataSet: once the stored data has diverged, unlock is refused
            // and the lock state is left as it is.
            if (_hasNewData)
            {
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence035);
                return false;
            }
 
            // Exceptions from Unlock are not caught here and reach the caller.
            DtmData.Unlock();
            return true;
        }

        /// <summary>
        /// Request the DTM to save its data set.
        /// </summary>
        public override bool SaveRequest(string dtmId)
        {
            // The id is captured by the closure below.
            string fDtmId = dtmId;
            base.SaveRequest(fDtmId);

            // Check the system tag
            if (!DtmId.Equals(fDtmId, StringComparison.InvariantCultureIgnoreCase))
            {
                // The request belongs to another DTM.
                string msg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                    "IFdtEvents::SaveRequest", DtmData == null ? null : DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.Info, msg);

                // Execute the call in the specific container
                FuncResult<bool> ret = DtmContainerManagerFdt1.LoadDtmAndExecute<bool>(GuidConverter.StringToGuid(fDtmId),
                    (IDtmContainerFdt1 owner) =>
                {
                    return owner.SaveRequest(fDtmId);
                });

                // No error
                if (ret.Executed)
                    return ret.Value;
            }

            DataAccessModeEnum accessMode = DataAccessMode;

            // In offline access mode a save is refused outright, before the state and data checks.
            if (accessMode == DataAccessModeEnum.Offline)
                return false;

            // Ignore changes e.g. while the DTM is still being opened.
            if (DtmState < DTMStateMachineEnum.Opened && DtmState != DTMStateMachineEnum.Exporting)
                return true;

            // The data may already be gone
            if (DtmData == null)
                return false;

            // If a conflict was detected, or the data was changed, everything
            // will be slow. This is ok, since no writing is normally occurring
            // anyway, so we just stop this thing from spinning out of control.
            if (_hasNewData)
            {
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence035);
                return false;
            }

            try
            {
                // The handler runs InvokePersistSave, which may be held back while a
                // StartDelaySaveRequests key is open.
                _saveRequestHandler.SaveRequest();

                // No change notice is sent while the container is being disposed, because the
                // listeners may already have dropped their subscription.
                if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
                    _dtmContainerEvents.OnDtmChanged(this, DtmId);
            }
            catch (Exception exc)
            {
                LogEvent(LogEventTypeEnum.Error, exc.Message, exc);
                return false;
            }

            return true;
        }
        /// <summary>
        /// Requests the DTMs to delay their save requests until this STop function 
        /// is called.
        /// </summary>
        /// <returns>Guid identifying the StartDelay/StopDelay</returns>
        public Guid StartDelaySaveRequests(object source, string tag = null)
        {
            // Delegate to the delegate for this.
            return _saveRequestHandler.StartDelaySaveRequests(source, tag);
        }
        /// <summary>
        /// Requests the DTMs to stop their delay for save requests.
        /// </summary>
        /// <param name="key"> Guid identifying the operation </param>
        public void StopDelaySaveRequests(Guid key)
        {
            // Delegate to the delegate for this.
            _saveRequestHandler.StopDelaySaveRequests(key);
        }


        #endregion

        #region Methods for the Persistence mechanism

        /// <summary>
        /// Notifies the container that one of its children has changed.
        /// </summary>
        public void DtmChildParameterChanged(string systemTag, bool setOwnerDataChanged)
        {
            try
            {
                // The DTM hears about the child change only when this container holds the lock or
                // nobody does; when another user holds it, the change is recorded in the data
                // store instead so that the other side receives it.
                if (DtmData.HoldsLock || !DtmData.IsLocked)
                {
                    if ((Fdt12XDtmObject as IFdtEvents) != null)
                    {
                        LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence030);

                        (Fdt12XDtmObject as IFdtEvents).OnChildParameterChanged(systemTag);
                    }
                }
                else
                {
                    LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence034);

                    // When false, which is the case when relaying a record-changed notice, nothing
                    // is written back, so the notice does not bounce between users.
                    if (setOwnerDataChanged)
                    {
                        #region Trigger DTMs OnDataChange event (we are starting with the child)
                        DtmData.TriggerDataChangedEvent(
                            "DtmChildParameterChanged", systemTag);
                        #endregion
                    }
                }
            }
            catch
            {
                // Nothing that we can do here.
            }
        }


        #region InvokePersist Methods
        /// <summary>
        /// Invokes one of the persistence interface method of the DTM.
        /// </summary>
        protected void InvokePersistInitNew()
        {
            // IPersistStreamInit is tried before IPersistPropertyBag; a DTM that implements
            // neither cannot start with a new data set and causes an exception.
            UCOMIPersistStreamInit persistStreamInit = Fdt12XDtmObject as UCOMIPersistStreamInit;
            UCOMIPersistPropertyBag persistPropertyBag;

            if (persistStreamInit != null)
            {
                string msgTxt = DtmContainerResources.DTMPersistence022;
                LogEvent(LogEventTypeEnum.Info, msgTxt);
                persistStreamInit.InitNew();
            }
            else if ((persistPropertyBag = Fdt12XDtmObject as UCOMIPersistPropertyBag) != null)
            {
                string msgTxt = DtmContainerResources.DTMPersistence022;
                LogEvent(LogEventTypeEnum.Info, msgTxt);
                persistPropertyBag.InitNew();
            }
            else
                throw new DTMFunctionNotSupportedException(this, DtmId,
                    DtmContainerResources.DTMPersistence002);
        }


        /// <summary>
        /// Loads the DTM from vendorData when it is non-empty. A null or empty array falls back to
        /// the data set stored in the database.
        /// </summary>
        protected void InvokePersistLoad(byte[] vendorData)
        {
            byte[] buffer = null;

            if (vendorData != null && vendorData.Length > 0)
                buffer = vendorData;
            else
            {
                #region Read the dataset xml tag from the database
                try
                {
                    buffer = DtmData.ReadFdt1Dataset();
                }
                catch (Exception ex)
                {
                    throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMPersistence006, ex);
                }
                #endregion
            }

            #region Stream into the DTM object using either IPresistStream or IPersistPropertyBag
            try
            {
                string msgTxt = DtmContainerResources.DTMPersistence024;
                LogEvent(LogEventTypeEnum.Info, msgTxt);

                DtmBinaryFormatter BinaryFormatter = new DtmBinaryFormatter(this);
                // The formatter chooses the persistence interface that the DTM supports and
                // streams the buffer into it.
                BinaryFormatter.Deserialize(Fdt12XDtmObject, buffer);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId,
                    DtmContainerResources.DTMPersistence003, ex);
            }
            #endregion
        }


        /// <summary>
        /// Serializes the DTM object into it's database.
        /// </summary>
        protected virtual void InvokePersistSave()
        {
            // Do not overwrite data that was changed by someone else.
            if (_hasNewData)
            {
                LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence035);
                return;
            }
            try
            {
                string msgTxt = DtmContainerResources.DTMPersistence023;
                LogEvent(LogEventTypeEnum.Info, msgTxt);

                DtmBinaryFormatter BinaryFormatter = new DtmBinaryFormatter(this);
                byte[] buffer = BinaryFormatter.Serialize(Fdt12XDtmObject);

                DtmData.WriteFdt1Dataset(buffer);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId,
                    DtmContainerResources.DTMPersistence001, ex);
            }
        }

        /// <summary>
        /// Invokes one of the persistence interfaces of the DTM.
        /// </summary>
        protected virtual void InvokePersistDispose()
        {
            UnregisterFromDtmDataEvents();
        }

        #endregion

        #region Import and Export

        /// <summary>
        /// Imports the XML-serialized DTM parameters that are passed in the DTM 
        /// Passport parameter.
        /// </summary>
        protected void InvokeImport(DTMImportExportData passport, ImportBehavior config)
        {
            byte[] buffer;

            byte[] dsetData = passport.DTMPersistentData;
            // Where imported dtm data is already saved in expected format, just save it again
            // - as the DTM is disposed after the import, it might be possible that the DTM doesnt get any chance
            //   to save it, for example if file export is used or the new resource is not stored externally
            if (passport.DTMExportFormat != DTMImportExportData.DTMExportFormatEnum.dtmImportExport)
            {
                // Do nothing here, we store the buffer later
                buffer = dsetData;
            }
            else
            {
                #region Import the parameters into DTM and internally store it
                // With NotStartDtm the raw passport bytes are stored and the data is flagged as
                // imported-but-not-started, so the DTM never sees them until it is started later.
                if (!config.NotStartDtm)
                {
                    // The DTM must be opened to import.
                    if (DtmState != DTMStateMachineEnum.Opened)
                    {
                        // States after Opened are reported as AfterOpen, and all earlier states as
                        // Closed.
                        DTMStateEnum currentState = DtmState > DTMStateMachineEnum.Opened ?
                            DTMStateEnum.AfterOpen : DTMStateEnum.Closed;
                        string msg = DtmContainerResources.DTMPersistence017 + DtmState;
                        throw new InvalidDTMStateException(this, DtmId, currentState, msg);
                    }

                    // Get the Passport interface
                    Ralronex.Fdt100.IDtmImportExport DTMPassport =
                          Fdt12XDtmObject as Ralronex.Fdt100.IDtmImportExport;
                    if (DTMPassport == null)
                    {
                        throw new DTMFunctionNotSupportedException(this, DtmId,
                            DtmContainerResources.DTMPersistence018);
                    }

                    try
                    {
                        // Get a Stream object to use for import
                        UComStream PassportDataStream = new UComStream(dsetData);
                        using (PassportDataStream)
                        {
                            string msgTxt = DtmContainerResources.DTMPersistence026;
                            LogEvent(LogEventTypeEnum.Info, msgTxt);

                            // Call import function with stream containing data
                            if (!DTMPassport.Import(PassportDataStream))
                            {
                                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence019);
                            }
                        }
                        string msgTxt1 = DtmContainerResources.DTMPersistence023;
                        LogEvent(LogEventTypeEnum.Info, msgTxt1);

                        DtmBinaryFormatter BinaryFormatter = new DtmBinaryFormatter(this);
                        // After Import the DTM is serialized again, so the store holds its native
                        // persistence format and not the passport format.
                        buffer = BinaryFormatter.Serialize(Fdt12XDtmObject);
                    }
                    catch (Exception ex)
                    {
                        throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence020, ex);
                    }
                }
                else
                {
                    this.DtmData.ImportedButNotStarted = true;
                    buffer = passport.DTMPersistentData;
                }
                #endregion
            }

            // Both paths end here, and this write overwrites the stored data set.
            DtmData.WriteFdt1Dataset(buffer);
        }

        /// <summary>
        /// Exports the DTM parameters into a DTM Passport.
        /// </summary>
        protected DTMImportExportData InvokeExport(ExportType exportType, ExportBehavior config)
        {
            byte[] dsetData;
            DTMImportExportData.DTMExportFormatEnum dsetFormat;
            Ralronex.Fdt100.IDtmImportExport PassportDataInterface = null;

            // Only a View export needs an opened DTM and uses IDtmImportExport; any other export
            // type always goes through the binary formatter.
            if (exportType == ExportType.View)
            {
                string msg = DtmContainerResources.DTMPersistence014 + DtmState;

                // ExportEvenOnline skips the Opened state check, for example while the DTM is
                // online.
                if (!config.ExportEvenOnline && DtmState != DTMStateMachineEnum.Opened)
                {
                    DTMStateEnum currentState = DtmState > DTMStateMachineEnum.Opened ?
                        DTMStateEnum.AfterOpen : DTMStateEnum.Closed;
                    throw new InvalidDTMStateException(this, DtmId, currentState, msg);
                }

                PassportDataInterface = Fdt12XDtmObject as IDtmImportExport;

                if (PassportDataInterface == null)
                {
                    msg = DtmContainerResources.DTMPersistence027;
                    LogEvent(LogEventTypeEnum.Info, msg);
                }
            }

            try
            {
                if (PassportDataInterface == null)
                {
                    string msgTxt = DtmContainerResources.DTMPersistence023;
                    LogEvent(LogEventTypeEnum.Info, msgTxt);

                    DtmBinaryFormatter BinaryFormatter = new DtmBinaryFormatter(this);
                    DtmPersistenceFormat dsetFormat1;
                    dsetData = BinaryFormatter.Serialize(Fdt12XDtmObject, false, out dsetFormat1);
                    // A PersistStream result is tagged comStream and every other format
                    // vendorSnippet; InvokeImport writes both of these back unchanged.
                    dsetFormat = dsetFormat1 == DtmPersistenceFormat.PersistStream ?
                        DTMImportExportData.DTMExportFormatEnum.comStream :
                        DTMImportExportData.DTMExportFormatEnum.vendorSnippet;
                }
                else	// export function is supported
                {
                    // Create the stream object to store the data in export process
                    UComStream PassportDataStream = new UComStream(0);
                    try
                    {
                        string msgTxt = DtmContainerResources.DTMPersistence025;
                        LogEvent(LogEventTypeEnum.Info, msgTxt);

                        if (!PassportDataInterface.Export(PassportDataStream))
                        {
                            throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence015);
                        }

                        // Receive the file content as a byte array
                        dsetData = PassportDataStream.GetBuffer();
                        dsetFormat = DTMImportExportData.DTMExportFormatEnum.dtmImportExport;

                    }
                    finally
                    {
                        ((IDisposable)PassportDataStream).Dispose();
                    }
                }

                // Create the DTM Passport 
                return new DTMImportExportData(DtmData.DeviceTypeInfo, DtmId, DtmData.XmlParameterTag,
                                    dsetData, dsetFormat);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence016, ex);
            }
        }

        #endregion

        /// <summary>
        /// Determine if any parameters in the DTM have been changed since 
        /// we last started to check (e.g. DTM dirty parameters).
        /// </summary>
        protected bool InvokeIsDirty(bool refreshParameters)
        {
            try
            {
                // A DTM that has not been opened is reported as not dirty, without asking it
                // anything.
                if (DtmState < DTMStateMachineEnum.Opened)
                    return false;

                // Reading the parameter XML can be costly, so refreshParameters controls whether
                // the cache is rebuilt first.
                LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence028);

                if (refreshParameters)
                {
                    // This will make sure that the XML that we get is up-to-date.
                    UpdateCachedDtmParametersXml();
                }

                // Read the dirty attribute of the document element
                XmlNamespaceManager nsMgr;
                XmlDocument PassportData = GetDtmParametersXml(out nsMgr);

                nsMgr.AddNamespace(@"fdt", @"http://www.fdt-jig.org/fdt1.2");
                nsMgr.AddNamespace(@"di", @"http://www.pidev.de/FDT/Interface/");
                nsMgr.AddNamespace(@"exp", @"http://www.siemens.com/fdt");

                // An XML document without a dirty attribute makes GetAttributeNode return null,
                // and the resulting exception comes out wrapped in DTMException. Only the exact
                // value "dirty" counts as changed.
                string isDirty = PassportData.DocumentElement.
                    GetAttributeNode(@"dirty").Value;

                string msgExc6 = DtmContainerResources.DTMPersistence029 + isDirty;
                LogEvent(LogEventTypeEnum.Info, msgExc6);

                return isDirty == @"dirty";

            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence004, ex);
            }

        }

#endregion

        #region Additional Methods for Event Notification

        /// <summary>
        /// Raises the dtm parameter changed event.
        /// </summary>
        protected void RaiseDtmParameterChangedEvent()
        {
#region DONOT REMOVE 
            // DtmMaintenanceContainer terminates subscription when DTM 
            // is disposing
            if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
                _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
#endregion
        }

        /// <summary>
        /// Raises the record locked event.
        /// </summary>
        /// <param name="userInfo">Holds user information of locking owner</param>
        protected void RaiseDtmRecordLockEvent(UserInformation userInfo)
        {
            // true marks a lock, and userInfo identifies the user who owns the lock.
            _dtmContainerEvents.OnDtmLockChanged(this, DtmId, true, userInfo);
        }

        /// <summary>
        /// Raises the record unlock event.
        /// </summary>
        /// <param name="userInfo">Holds user information of lock owner</param>
        protected void RaiseDtmRecordUnlockEvent(UserInformation userInfo)
        {
            // false marks an unlock.
            _dtmContainerEvents.OnDtmLockChanged(this, DtmId, false, userInfo);
        }

        #endregion

        #region Methods that register and unregister for events in DTM data

        /// <summary>
        /// Register this persistence object for events that are triggered in the DTM data.
        /// </summary>
        protected override void RegisterForDtmDataEvents(IDtmData dtmData)
        {
            // Each registration must be matched by UnregisterFromDtmDataEvents, or the data store
            // keeps this container reachable through the handlers.
            dtmData.Locked += new LockedEventHandler(OnFdt1DataLocked);
            dtmData.Unlocked += new LockedEventHandler(OnFdt1DataUnlocked);
            dtmData.RecordChanged += new RecordChangedEventHandler(OnFdt1DataRecordChanged);
        }

        /// <summary>
        /// Unregister from dtm data events.
        /// </summary>
        protected override void UnregisterFromDtmDataEvents()
        {
            IDtmData dtmData;

            // The DtmData getter may throw once the container is torn down; this is treated as
            // nothing to unregister.
            try
            {
                dtmData = DtmData;
            }
            catch
            {
                dtmData = null;
            }

            if (dtmData == null)
                return;

            // Removing a new delegate instance works because delegates to the same method and
            // target compare equal.
            dtmData.Locked -= new LockedEventHandler(OnFdt1DataLocked);
            dtmData.Unlocked -= new LockedEventHandler(OnFdt1DataUnlocked);
            dtmData.RecordChanged -= new RecordChangedEventHandler(OnFdt1DataRecordChanged);
        }

        #endregion



        #region Event Sinks for the events that we register for at data level

        /// <summary>
        /// Respond to a lock requested message
        /// </summary>
        /// <param name="userInfo">Holds user information of the locking owner</param>
        void OnFdt1DataLocked(object sender, UserInformation userInfo)
        {
            // Lock notices are handled only when a multi-user environment is present.
            if (this.Environment.MultiUserEnvironment == null)
                return;

            try
            {
                IDtm lockedDtmInterface = base.Fdt12XDtmObject;

                // The DTM object may already be gone, stop
                if (lockedDtmInterface == null)
                    return;

                IFdtEvents iFdtEvents = lockedDtmInterface as IFdtEvents;
                if (iFdtEvents != null)
                {
                    LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence031);
                    // The lock event is raised only when the DTM implements IFdtEvents, so parents
                    // see no lock change for DTMs without it.
                    iFdtEvents.OnLockDataSet(base.DtmId, userInfo.UserName);

                    // Raise our event - container in turn can 
                    // tell parent of lock change
                    RaiseDtmRecordLockEvent(userInfo);
                }
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMPersistence009, ex);
            }
        }



        void OnFdt1DataUnlocked(object sender, UserInformation userInfo)
        {
            IMultiUserEnvironment multiUserEnv =
                base.Environment.MultiUserEnvironment;

            if (multiUserEnv == null)
                return;

            try
            {
                IDtm unlockedDtmInterface = base.Fdt12XDtmObject;
                // The DTM object may already be gone, stop
                if (unlockedDtmInterface == null)
                    return;

                IFdtEvents iFdtEvents =
                     unlockedDtmInterface as IFdtEvents;

                if (iFdtEvents != null)
                {
                    LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence032);

                    // A false result means the DTM refused to take the other user's data. The host
                    // then decides whether to dispose the DTM or keep it running with the data
                    // marked as diverged.
                    bool retVal = iFdtEvents.OnUnlockDataSet(base.DtmId, userInfo.UserName);
                    if (retVal == false)
                    {
                        LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence007);

                        // can't overwrite data, dispose or reload DTM
                        bool dispose = multiUserEnv.DTMDataSynchronizationFailed(base.DtmId);
                        if (dispose == true)
                        {
                            LogEvent(LogEventTypeEnum.Warning, DtmContainerResources.DTMPersistence008);

                            // Dispose of the current DTM, its data has changed
                            DtmContainerManagerFdt1.DisposeDtm(this.SystemTag, true, true);
                        }
                        else
                        {
                            // Once set, _hasNewData is never cleared in this class, so lock,
                            // unlock, save, persist-save and parameter-change propagation all stay
                            // refused or stopped for the rest of this container's life.
                            _hasNewData = true;
                        }
                    }

                    // Inform the system that we received an unlock, this allows
                    // the Maintenance container to refresh the DTM.

                    RaiseDtmRecordUnlockEvent(userInfo);
                }
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMPersistence010, ex);
            }
        }

        void OnFdt1DataRecordChanged(object sender, UserInformation userInfo, string reason, string tag)
        {
            if (base.Environment.MultiUserEnvironment == null)
                return;

            try
            {
                // The reason strings must match those passed to TriggerDataChangedEvent in this
                // class; any other reason is ignored.
                if (reason == "DtmOnParameterChanged")
                {
                    // Don't get hung up by null pointer exceptions...
                    IDtm onParamChangedInterface = base.Fdt12XDtmObject;


                    // The DTM object may already be gone, stop
                    if (onParamChangedInterface == null)
                        return;

                    // Make sure that we have a IFdtEvents interface
                    IFdtEvents iFdtEvents =
                        onParamChangedInterface as IFdtEvents;

                    if (iFdtEvents != null)
                    {
                        LogEvent(LogEventTypeEnum.Info, DtmContainerResources.DTMPersistence033);

                        // Inform the DTM of the param change
                        iFdtEvents.OnParameterChanged(base.DtmId, tag);

                        // Inform the maintenance container, or whoever
                        RaiseDtmParameterChangedEvent();
                    }
                }
                else if (reason == "DtmChildParameterChanged")
                {
                    // One of our children has changed, relay message, but don't set our dirty flag.
                    DtmChildParameterChanged(tag, false);
                }
            }
            catch (Exception ex)
            {
                LogEvent(LogEventTypeEnum.Error, DtmContainerResources.DTMPersistence011, ex);
            }
        }


        #endregion
    }
}
