/*
 * Connects a hosted FDT 1.x DTM object to its stored device data. It answers the DTM's persistence
 * calls (parameter changed, lock, unlock, save request) and stores the serialized DTM in one
 * instance-data entry keyed by a fixed GUID. It also passes lock, unlock and record-changed
 * notifications from the data layer back to the DTM. Load, save and import read or write that
 * entry between StartTransaction and CloseTransaction(true). A flag set when the DTM cannot
 * resynchronize after an unlock makes later lock, unlock, save and parameter-changed calls log a
 * warning and stop. Save requests can be held back between StartDelaySaveRequests and
 * StopDelaySaveRequests, which then performs one save.
 */
using System;
using System.Xml;
using Ralronex.COMInterop;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.DataTypes;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Project {
    /// <summary>
    /// Implementation of FDT persistence interface methods and events (DTMPersistence interface methods and events).
    /// </summary>
    internal abstract class Fdt1DtmPersistence : Fdt1DtmContainerBase
    {
        #region Properties

        /// <summary>
        /// While true, OnParameterChanged returns before any propagation, so parameter
        /// notifications that arrive during teardown are dropped.
        /// </summary>
        protected bool IsDisposing
        {
            get;
            set;
        }

        #endregion Properties

        /// <summary>
        /// These strings are passed as the changed-data tag to TriggerDataChangedEvent and matched
        /// by the switch in OnRecordChanged, so the sending and receiving sides must keep the same
        /// values.
        /// </summary>
        internal const string DtmParameterChangedEvent = "DtmParameter";
        internal const string DtmChildParameterChangedEvent = "ChildDtmParameter";

        /// <summary>
        /// Key of the single instance-data entry that holds the serialized DTM. InvokePersistLoad,
        /// InvokePersistSave and InvokeImport all use it, so changing it leaves previously stored
        /// data unreachable.
        /// </summary>
        internal const string Fdt1InstanceDataId = "51CEA9DB-B5F5-4BE0-9B38-87E728EF7D88";

        /// <summary>
        /// Nesting depth of OnParameterChanged. With the check for a depth greater than 3, nested
        /// calls at depths 0, 1, 2 and 3 proceed (four in all), and the fifth returns at once. The
        /// finally block brings it back down even when propagation throws.
        /// </summary>
        private int _activeParameterChangedEventCount;
        /// <summary>
        /// Set only by HandleUnlockedEvent, when the DTM fails to take over unlocked data and the
        /// environment keeps it alive. Nothing in this class clears it.
        /// </summary>
        private bool _dtmDataUnsynchronized;
        /// <summary>
        /// While true, SaveRequest only records a pending save instead of serializing.
        /// </summary>
        private bool _delaySaveRequest;
        /// <summary>
        /// Several save requests made while delayed collapse into this one flag, so
        /// StopDelaySaveRequests saves once.
        /// </summary>
        private bool _isSaveRequestPending;

        protected Fdt1DtmPersistence(BaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        /// <summary>
        /// Detaches the data-event handlers if dispose did not. Exceptions are swallowed because an
        /// exception escaping a finalizer terminates the process.
        /// </summary>
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~Fdt1DtmPersistence()
        {
            try
            {
                UnregisterFromDtmDataEvents();
            }
            catch (Exception)
            {
            }
        }

        public override void OnParameterChanged(string systemTag, string parameter)
        {
            // A system tag belonging to another DTM is only logged. Processing continues with this
            // container's own data.
            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                               "OnParameterChanged", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
            }

            if (DtmData == null)
            {
                return;
            }

            if (IsDisposing)
            {
                return;
            }

            // Notifications from a DTM that is not yet connected are ignored.
            if (DtmState < DTMStateMachineEnum.connected)
            {
                return;
            }

            // take into account possible recursion (OnChildParameterChanged calls DTM -> DTM changes Parameters of DTM -> DTM calls OnParameterChanged
            if (_activeParameterChangedEventCount > 3)
            {
                return;
            }

            try
            {
                _activeParameterChangedEventCount++;

                // The base implementation runs inside the counted region, so any re-entry it
                // causes counts toward the depth limit.
                base.OnParameterChanged(systemTag, parameter);

                // The return still passes through the finally block, so the depth counter stays
                // balanced.
                if (_dtmDataUnsynchronized)
                {
                    LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence035);
                    return;
                }


                try
                {
                    // Publishes the change through the data layer with the DtmParameter tag, which
                    // OnRecordChanged recognises on receiving containers. It then notifies the
                    // parent DTM and finally raises the local event.
                    DtmData.TriggerDataChangedEvent(DtmParameterChangedEvent, parameter);

                    Fdt1DtmContainerManager.SendParameterChangedToParent(DtmId);

                    RaiseDtmParameterChangedEvent();
                }
                catch (Exception e)
                {
                    // Failures are logged and not rethrown, so the calling DTM never sees an error
                    // from this notification.
                    LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMPersistence012, e);
                }
            }
            finally
            {
                _activeParameterChangedEventCount--;
            }
        }

        public override bool LockDataSet(string systemTag)
        {
            // The base call's return value is discarded. The answer comes only from the guards
            // below and from the data layer.
            base.LockDataSet(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                               "LockDataSet", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
            }

            if (DtmData == null)
            {
                // Without stored data there is nothing to lock, so the DTM is told the lock
                // succeeded.
                return true;
            }

            if (_dtmDataUnsynchronized)
            {
                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence035);
                return false;
            }

            try
            {
                UserInformation temp;
                // The out user information is not used; only Lock's boolean result is returned.
                bool result = DtmData.Lock(out temp);

                return result;
            }
            catch (DBAdapterRecordLockException)
            {
                // A record lock held elsewhere surfaces as this exception and is reported to the
                // DTM as a refused lock, not as an error.
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence036);
                return false;
            }
        }

        public override bool UnlockDataSet(string systemTag)
        {
            base.UnlockDataSet(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                               "UnlockDataSet", DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);
            }

            if (DtmData == null)
            {
                return true;
            }

            if (_dtmDataUnsynchronized)
            {
                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence035);
                return false;
            }

            // After the guards, unlocking always reports success.
            DtmData.Unlock();
            return true;
        }

        public override bool SaveRequest(string systemTag)
        {
            base.SaveRequest(systemTag);

            if (!DtmId.Equals(systemTag, StringComparison.InvariantCultureIgnoreCase))
            {
                string message = string.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType,
                                               "SaveRequest", DtmData == null ? null : DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.fdtInfo, message);

                // For another DTM's tag, the manager loads that DTM and forwards the request. If
                // it ran, its answer is returned; otherwise the request falls through to this
                // container's own save.
                var result = Fdt1DtmContainerManager.LoadDtmAndExecute(systemTag, (fdt1DtmContainer) => fdt1DtmContainer.SaveRequest(systemTag));
                if (result.Executed)
                {
                    return result.Value;
                }
            }

            // Read-only access refuses every save.
            if (DataAccessMode == DataAccessMode.ReadOnly)
            {
                return false;
            }

            // A DTM below connected reports success without saving, unless it is a zombie; a
            // zombie DTM is still saved.
            if ((DtmState < DTMStateMachineEnum.connected)
                && (DtmState != DTMStateMachineEnum.zombie))
            {
                return true;
            }

            if (DtmData == null)
            {
                return false;
            }

            if (_dtmDataUnsynchronized)
            {
                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence035);
                return false;
            }


            try
            {
                // In both branches DtmChanged is still raised right away, even when the actual
                // save is deferred.
                if (!_delaySaveRequest)
                {
                    InvokePersistSave();
                }
                else
                {
                    _isSaveRequestPending = true;
                }

                if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
                {
                    Events.OnDtmChanged(this, DtmId);
                }
            }
            catch (Exception e)
            {
                // InvokePersistSave wraps its failures in DTMException, which is caught here and
                // reported to the DTM as a failed save.
                LogEvent(LogEventTypeEnum.exception, e.Message, e);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Calls do not nest: a single StopDelaySaveRequests ends any number of earlier starts.
        /// </summary>
        public void StartDelaySaveRequests()
        {
            _delaySaveRequest = true;
        }

        public void StopDelaySaveRequests()
        {
            // The delay is cleared before saving. If InvokePersistSave throws, the pending flag
            // stays set and a later call tries the save again.
            _delaySaveRequest = false;
            if (_isSaveRequestPending)
            {
                InvokePersistSave();
                _isSaveRequestPending = false;
            }
        }

        /// <summary>
        /// If this container holds the lock, or the record is not locked at all, the DTM object is
        /// told directly through OnChildParameterChanged. If another holder has the lock, the
        /// change is only published through the data layer, and only when triggerDataChangedEvent
        /// is true. OnRecordChanged passes false, so a change received from the data layer is not
        /// published again. All exceptions are swallowed without logging.
        /// </summary>
        public virtual void DtmChildParameterChanged(string dtmId, bool triggerDataChangedEvent)
        {
            try
            {
                if (DtmData.HoldsLock || !DtmData.IsLocked)
                {
                    var dtmEvent = Fdt12XDtmObject as IFdtEvents;
                    if (dtmEvent != null)
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence030);
                        dtmEvent.OnChildParameterChanged(dtmId);
                    }
                }
                else // synchronize 
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence034);
                    if (triggerDataChangedEvent)
                        DtmData.TriggerDataChangedEvent(DtmChildParameterChangedEvent, dtmId);
                }
            }
            catch
            {
            }
        }




        /// <summary>
        /// Stream persistence is tried before the property bag, and only one InitNew is called. A
        /// DTM supporting neither gets DTMFunctionNotSupportedException.
        /// </summary>
        protected void InvokePersistInitNew()
        {
            var persistStreamInit = Fdt12XDtmObject as UCOMIPersistStreamInit;

            if (persistStreamInit != null)
            {
                string message = DTMContainerResources.DTMPersistence022;
                LogEvent(LogEventTypeEnum.fdtInfo, message);
                persistStreamInit.InitNew();
                return;
            }

            var persistPropertyBag = Fdt12XDtmObject as UCOMIPersistPropertyBag;
            if (persistPropertyBag != null)
            {
                string message = DTMContainerResources.DTMPersistence022;
                LogEvent(LogEventTypeEnum.fdtInfo, message);
                persistPropertyBag.InitNew();
                return;
            }

            throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMPersistence002);
        }


        /// <summary>
        /// A non-empty argument is loaded as given. A null or empty one makes the method read the
        /// stored entry instead. If no entry exists, null is handed to the deserializer.
        /// </summary>
        protected void InvokePersistLoad(byte[] dtmData)
        {
            byte[] dtmDataToLoad = null;
            if ((dtmData != null) && (dtmData.Length != 0))
            {
                dtmDataToLoad = dtmData;
            }
            else
            {
                try
                {
                    DtmData.PersistentData.StartTransaction();
                    if (DtmData.PersistentData.InstanceData.ContainsKey(Fdt1InstanceDataId))
                    {
                        dtmDataToLoad = DtmData.PersistentData.InstanceData[Fdt1InstanceDataId].ReadData();
                    }
                    DtmData.PersistentData.CloseTransaction(true);
                }
                catch (Exception e)
                {
                    // A failure while reading the store is wrapped by GetCausalException.
                    // Deserialization failures below are wrapped in DTMException instead.
                    throw RuntimeFrameException.GetCausalException(this, DTMContainerResources.DTMPersistence006, e);
                }
            }

            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence024);

                var dtmDataSerializer = new Fdt1DtmDataSerializer(this);
                dtmDataSerializer.Deserialize(Fdt12XDtmObject, dtmDataToLoad);
            }
            catch (Exception e)
            {
                throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence003, e);
            }
        }


        /// <summary>
        /// Serialization runs before the transaction opens, so a serializer failure leaves the
        /// store untouched. The entry is added on the first save and overwritten afterwards, and
        /// every failure is rethrown as DTMException.
        /// </summary>
        protected virtual void InvokePersistSave()
        {
            if (_dtmDataUnsynchronized)
            {
                LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence035);
                return;
            }

            try
            {
                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence023);

                var dtmDataSerializer = new Fdt1DtmDataSerializer(this);
                byte[] dtmData = dtmDataSerializer.Serialize(Fdt12XDtmObject);

                DtmData.PersistentData.StartTransaction();
                if (!DtmData.PersistentData.InstanceData.ContainsKey(Fdt1InstanceDataId))
                {
                    DtmData.PersistentData.InstanceData.Add(Fdt1InstanceDataId, dtmData);
                }
                else
                {
                    DtmData.PersistentData.InstanceData[Fdt1InstanceDataId].WriteData(dtmData);
                }
                DtmData.PersistentData.CloseTransaction(true);
            }
            catch (Exception e)
            {
                throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence001, e);
            }
        }

        /// <summary>
        /// Only detaches the data-event handlers; nothing is saved here.
        /// </summary>
        protected virtual void InvokePersistDispose()
        {
            UnregisterFromDtmDataEvents();
        }



        /// <summary>
        /// Takes one of three paths. Formats other than dtmImportExport are stored as given. The
        /// dtmImportExport format, when the DTM is to be started, is fed to the DTM's Import and
        /// then replaced by the DTM's own serialized state. With NotStartDtm, the raw bytes are
        /// stored and the data is flagged ImportedButNotStarted. Every path ends by writing the
        /// instance-data entry.
        /// </summary>
        protected void InvokeImport(DTMImportExportData dtmImportExportData, ImportBehavior behavior)
        {
            byte[] dtmData;

            byte[] dtmImportExportBinaryData = dtmImportExportData.DTMPersistentData;
            DTMImportExportData.DTMExportFormatEnum format = dtmImportExportData.DTMExportFormat;
            if (format != DTMImportExportData.DTMExportFormatEnum.dtmImportExport)
            {
                dtmData = dtmImportExportBinaryData;
            }
            else if (!behavior.NotStartDtm)
            {
                if (DtmState != DTMStateMachineEnum.configured)
                {
                    // The state handed to the exception is idle when the DTM is above connected
                    // and stopped otherwise, including at connected itself.
                    var dtmChangingToState = (DTMStateEnum) ((DtmState > DTMStateMachineEnum.connected)
                                                                 ? DTMStateEnum.idle
                                                                 : DTMStateEnum.stopped);
                    string reason = DTMContainerResources.DTMPersistence017 + DtmState;
                    throw new InvalidDTMStateException(this, DtmId, dtmChangingToState, reason);
                }

                var dtmImportExport = Fdt12XDtmObject as IDtmImportExport;
                if (dtmImportExport == null)
                {
                    throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMPersistence018);
                }

                try
                {
                    using (var importStream = new UComStream(dtmImportExportBinaryData))
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence026);
                        bool success = dtmImportExport.Import(importStream);
                        if (!success)
                        {
                            // This exception is caught by the catch below and wrapped again, so
                            // callers see the DTMPersistence020 error with this one inside.
                            throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence019);
                        }
                    }
                    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence023);

                    var dtmDataSerializer = new Fdt1DtmDataSerializer(this);
                    dtmData = dtmDataSerializer.Serialize(Fdt12XDtmObject);
                }
                catch (Exception e)
                {
                    throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence020, e);
                }
            }
            else
            {
                DtmData.ImportedButNotStarted = true;

                dtmData = dtmImportExportData.DTMPersistentData;
            }

            // This write is outside any try, so store failures reach the caller without wrapping.
            DtmData.PersistentData.StartTransaction();
            if (!DtmData.PersistentData.InstanceData.ContainsKey(Fdt1InstanceDataId))
            {
                DtmData.PersistentData.InstanceData.Add(Fdt1InstanceDataId, dtmData);
            }
            else
            {
                DtmData.PersistentData.InstanceData[Fdt1InstanceDataId].WriteData(dtmData);
            }
            DtmData.PersistentData.CloseTransaction(true);
        }


        /// <summary>
        /// For otherThanMemento, the state check applies unless ExportEvenOnline is set. A DTM
        /// without IDtmImportExport falls back to memento export with an info log. Memento export
        /// always skips the state check.
        /// </summary>
        protected DTMImportExportData InvokeExport(ExportType exportType, ExportBehavior behavior)
        {
            IDtmImportExport dtmImportExport = null;
            if (exportType == ExportType.otherThanMemento)
            {
                if (!behavior.ExportEvenOnline && DtmState != DTMStateMachineEnum.configured)
                {
                    // Throws before the try block, so this state error is not wrapped into the
                    // DTMPersistence016 exception.
                    var dtmChangingToState = (DTMStateEnum)((DtmState > DTMStateMachineEnum.connected) ? DTMStateEnum.idle : DTMStateEnum.stopped);
                    string reason = DTMContainerResources.DTMPersistence014 + DtmState;
                    throw new InvalidDTMStateException(this, DtmId, dtmChangingToState, reason);
                }

                dtmImportExport = Fdt12XDtmObject as IDtmImportExport;
                if (dtmImportExport == null)
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence027);
                }
            }

            try
            {
                byte[] dtmData;
                DTMImportExportData.DTMExportFormatEnum format;

                if (dtmImportExport == null)
                {
                    LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence023);

                    var dtmDataSerializer = new Fdt1DtmDataSerializer(this);
                    DtmPersistenceFormat persistenceFormat;
                    dtmData = dtmDataSerializer.Serialize(Fdt12XDtmObject, false, out persistenceFormat);
                    // Only a PersistStream result is labelled fdtMemento; every other persistence
                    // format is labelled fdtMementoIdSectionObsolete.
                    format = (persistenceFormat == DtmPersistenceFormat.PersistStream)
                                 ? DTMImportExportData.DTMExportFormatEnum.fdtMemento
                                 : DTMImportExportData.DTMExportFormatEnum.fdtMementoIdSectionObsolete;
                }
                else
                {
                    // The DTM writes into an empty COM stream, whose bytes are then copied out. A
                    // false result from Export is rewrapped by the outer catch.
                    using (var exportStream = new UComStream(0))
                    {
                        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence025);

                        bool success = dtmImportExport.Export(exportStream);
                        if (!success)
                        {
                            throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence015);
                        }

                        dtmData = exportStream.ToArray();
                        format = DTMImportExportData.DTMExportFormatEnum.dtmImportExport;
                    }
                }

                // The returned data bundles device type info, the DTM id, the XML parameter tag,
                // the bytes and the format label chosen above.
                var dtmImportExportData = new DTMImportExportData(DtmData.DeviceTypeInfo, DtmId, DtmData.XmlParameterTag,
                                                                  dtmData, format);
                return dtmImportExportData;
            }
            catch (Exception e)
            {
                throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence016, e);
            }
        }

        /// <summary>
        /// A DTM below connected always reports clean. Otherwise the root element's storageState
        /// attribute decides, and only "transient" counts as dirty. Any failure, including a
        /// missing attribute, ends in DTMException.
        /// </summary>
        protected bool InvokeIsDirty(bool updateDtmParametersFirst)
        {
            try
            {
                if (DtmState < DTMStateMachineEnum.connected)
                    return false;

                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence028);

                if (updateDtmParametersFirst)
                {
                    // Refreshes the cached parameter XML first when asked, so the storage state
                    // read below is current.
                    UpdateCachedDtmParametersXml();
                }

                XmlNamespaceManager nsmgr;
                System.Xml.XmlDocument dtmParametersXml = GetDtmParametersXml(out nsmgr);

                nsmgr.AddNamespace("ns", "x-schema:DTMParameterSchema.xml");
                nsmgr.AddNamespace("fdt", "x-schema:FDTDataTypesSchema.xml");
                nsmgr.AddNamespace("appId", "x-schema:FDTApplicationIdSchema.xml");

                // GetAttributeNode matches the qualified name literally, so the document itself
                // must use the fdt prefix for this attribute.
                var attribute = dtmParametersXml.DocumentElement.GetAttributeNode("fdt:storageState");
                string storageState = attribute.Value;

                string message = DTMContainerResources.DTMPersistence029 + storageState;
                LogEvent(LogEventTypeEnum.fdtInfo, message);
                return (storageState == "transient");
            }
            catch (Exception e)
            {
                throw new DTMException(this, DtmId, DTMContainerResources.DTMPersistence004, e);
            }
        }


        protected void RaiseDtmParameterChangedEvent()
        {
            // Suppressed while the container is being disposed, as in SaveRequest.
            if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
            {
                Events.OnDtmParameterChanged(this, DtmId);
            }
        }

        protected void RaiseDtmRecordLockEvent(UserInformation lockedByUser)
        {
            // The boolean passed to OnDtmLockChanged is true for a lock and false for an unlock;
            // otherwise the two methods are identical.
            Events.OnDtmLockChanged(this, DtmId, true, lockedByUser);
        }

        protected void RaiseDtmRecordUnlockEvent(UserInformation unlockedByUser)
        {
            Events.OnDtmLockChanged(this, DtmId, false, unlockedByUser);
        }



        /// <summary>
        /// UnregisterFromDtmDataEvents detaches exactly these three handlers, so the two methods
        /// must stay in step.
        /// </summary>
        protected override void RegisterForDtmDataEvents(IDtmData dtmData)
        {
            dtmData.Locked += HandleLockedEvent;
            dtmData.Unlocked += HandleUnlockedEvent;
            dtmData.RecordChanged += OnRecordChanged;
        }

        protected override void UnregisterFromDtmDataEvents()
        {
            IDtmData dtmData;
            try
            {
                // A DtmData getter that throws is treated like a null one, so this method can run
                // from the finalizer without raising.
                dtmData = DtmData;
            }
            catch
            {
                dtmData = null;
            }

            if (dtmData == null)
                return;

            dtmData.Locked -= HandleLockedEvent;
            dtmData.Unlocked -= HandleUnlockedEvent;
            dtmData.RecordChanged -= OnRecordChanged;
        }

        /// <summary>
        /// Acts only inside a multi-user environment. It tells the DTM who locked the data set and
        /// then raises the lock event; failures are logged.
        /// </summary>
        private void HandleLockedEvent(object sender, UserInformation userInfo)
        {
            IMultiUserEnvironment multiUserEnv = Environment.MultiUserEnvironment;
            if (multiUserEnv == null)
                return;

            try
            {
                IDtm dtm = Fdt12XDtmObject;
                if (dtm == null)
                    return;

                var dtmEvents = dtm as IFdtEvents;
                if (dtmEvents == null)
                    return;

                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence031);
                dtmEvents.OnLockDataSet(DtmId, userInfo.UserName);
                RaiseDtmRecordLockEvent(userInfo);
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMPersistence009, e);
            }
        }

        private void HandleUnlockedEvent(object sender, UserInformation userInfo)
        {
            IMultiUserEnvironment multiUserEnv = Environment.MultiUserEnvironment;
            if (multiUserEnv == null)
                return;

            try
            {
                IDtm dtm = Fdt12XDtmObject;
                if (dtm == null)
                    return;

                var dtmEvents = dtm as IFdtEvents;
                if (dtmEvents == null)
                    return;

                LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence032);
                // A false answer means the DTM could not take over the data released by the
                // unlock.
                bool result = dtmEvents.OnUnlockDataSet(DtmId, userInfo.UserName);

                if (!result)
                {
                    LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence007);
                    // The multi-user environment decides the outcome: either the DTM is disposed
                    // through the manager, or this container is marked unsynchronized and refuses
                    // further persistence work.
                    bool dispose = multiUserEnv.DTMDataSynchronizationFailed(DtmId);
                    if (dispose)
                    {
                        LogEvent(LogEventTypeEnum.warning, DTMContainerResources.DTMPersistence008);
                        Fdt1DtmContainerManager.DisposeDtm(DtmId, true, true);
                    }
                    else
                    {
                        _dtmDataUnsynchronized = true;
                    }
                }
                // Raised on every path that reaches this point, including after the DTM has been
                // disposed.
                RaiseDtmRecordUnlockEvent(userInfo);
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMPersistence010, e);
            }
        }

        /// <summary>
        /// Handles data-layer change notifications in a multi-user environment only. Tags other
        /// than the two constants are ignored, and errors are logged.
        /// </summary>
        private void OnRecordChanged(object sender, UserInformation userInfo, string changedData, string changeInfo)
        {
            IMultiUserEnvironment multiUserEnv = Environment.MultiUserEnvironment;
            if (multiUserEnv == null)
                return;

            try
            {
                switch (changedData)
                {
                    case DtmParameterChangedEvent:
                        {
                            IDtm dtm = Fdt12XDtmObject;
                            if (dtm == null)
                                return;

                            var dtmEvents = dtm as IFdtEvents;
                            if (dtmEvents == null)
                                return;

                            LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMPersistence033);
                            // Notifies the DTM object directly and raises the local event without
                            // calling TriggerDataChangedEvent, so the received change is not
                            // published again.
                            dtmEvents.OnParameterChanged(DtmId, changeInfo);
                            RaiseDtmParameterChangedEvent();
                        }
                        break;


                    case DtmChildParameterChangedEvent:
                        // Passing false keeps a child change received from the data layer from
                        // being published again when another holder has the lock.
                        DtmChildParameterChanged(changeInfo, false);
                        break;
                }
            }
            catch (Exception e)
            {
                LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMPersistence011, e);
            }
        }

    }
}
