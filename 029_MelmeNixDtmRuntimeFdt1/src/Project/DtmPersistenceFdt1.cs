/*
 * Adds persistence, dataset locking and change notification to an FDT 1.x DTM container. The DTM's
 * state moves between the COM DTM object and the data record through DtmBinaryFormatter, or
 * through the DTM's own IDtmImportExport for native import and export. The DTM's callbacks
 * (OnParameterChanged, LockDataSet, UnlockDataSet, SaveRequest) are served here, and the data
 * record's Locked, Unlocked and RecordChanged events are passed back to the DTM as IFdtEvents
 * calls and to container listeners through _dtmContainerEvents. The shared _disableProxyEvents
 * flag is set when a DTM refuses an unlock that the multi-user environment does not report as a
 * failed synchronization. While it is set, the lock, unlock, save and parameter-change paths log a
 * warning and stop.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    using System;
    using System.Xml;
    using Ralronex.COMInterop;
    using Ralronex.Fdt100;
    using MelmeNix.Runtime;
    using MelmeNix.Runtime.Callbacks;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Utilities;
    using MelmeNix.DtmRuntime;
    using MelmeNix.DtmRuntime.Data;
    using MelmeNix.DtmRuntime.Fdt1;
    using MelmeNix.DtmRuntime.Fdt1.Internal;
    using MelmeNix.DtmRuntime.Fdt1.Persistence;
    using MelmeNix.DtmRuntime.Fdt1.Project.Internal;
    using MelmeNix.DtmRuntime.Fdt1.Resources;

    internal abstract class DtmPersistenceFdt1 : DtmContainerBaseFdt1
    {
        /// <summary>
        /// Set only in OnDtmDataUnlocked. Once true, OnParameterChanged (after its base call),
        /// LockDataSet, UnlockDataSet, SaveRequest and InvokePersistSave log DTMPersistence035 and
        /// do nothing further. No code in this class sets it back to false.
        /// </summary>
        private bool _disableProxyEvents;
        /// <summary>
        /// Counts the OnParameterChanged calls currently nested on the stack. Calls that see 0, 1,
        /// 2 or 3 run, so at most four levels run, and a fifth nested call returns at once.
        /// </summary>
        private int _notifyCount;
        /// <summary>
        /// Created in the constructor around InvokePersistSave. SaveRequest saves through it, and
        /// StartDelaySaveRequests and StopDelaySaveRequests hand their calls to it.
        /// </summary>
        private readonly Fdt1DtmSaveRequestHandler _saveRequestHandler;
        /// <summary>
        /// Backing field for IsDisposing. While true, OnParameterChanged returns before any
        /// notification. Only derived classes can set it, through the protected property.
        /// </summary>
        private bool _isDisposing;

        protected DtmPersistenceFdt1(IBaseAspects applicationContainer)
            : base(applicationContainer)
        {
            // Binding the handler to InvokePersistSave means a save request ends in serializing
            // the DTM object into the data record.
            _saveRequestHandler = new Fdt1DtmSaveRequestHandler(InvokePersistSave);
        }

        /// <summary>
        /// Removes the data-record event subscriptions if they are still in place when the object
        /// is finalized. Exceptions from the removal are swallowed so that finalization itself
        /// cannot throw.
        /// </summary>
        ~DtmPersistenceFdt1()
        {
            try
            {
                UnregisterFromDtmDataEvents();
            }
// ReSharper disable EmptyGeneralCatchClause
            catch (Exception)
// ReSharper restore EmptyGeneralCatchClause
            {
                //// no logging at this time (disposing logger in proper sequence
                //// is too difficult w/o deep knowledge of the logging layer causing high
                //// risc of further java-thread exceptions caused accidentally by this log call
                //// instead we rely on the existing logging functions for fdt1 calls
            }
        }

        protected bool IsDisposing
        {
            get
            {
                return _isDisposing;
            }
            set
            {
                _isDisposing = value;
            }
        }

        /// <summary>
        /// Is called when a parameter has changed in DTM memory, usally from the DTM
        /// <para>
        /// This function is notifying dependent DTM instances and the client  
        /// </para>
        /// </summary>
        /// <param name="dtmId">SysteemTag of DTM calling this function</param>
        /// <param name="changedParameter">identifies parms changed by DTM</param>
        public override void OnParameterChanged(string dtmId, string changedParameter)
        {
            // sicherheitshalber schauen
            if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
            {
                // A different id is only logged. The call still goes on and is handled by this
                // instance.
                string logMsg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, Fdt1CommonInterfaces.FunctionNames.OnParameterChanged, DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.InfoEvent, logMsg);
            }

            if (DtmData == null)
            {
                return;
            }

            if (IsDisposing)
            {
                return;
            }

            // Der IDtm_IdtmContainerManager.DisposeDtm-Parameter schkDirtyBeforeDispose könnte an dieser Stelle interessant sein, soll aber in fdt1 ignoriert werden.

            // during dispose do not call OnParameterChanged()
            // during temp. DTM start (not before an uploads) do not call OnParameterChanged()
            if (DtmState < DTMStateMachineEnum.Init)
            {
                // Below Init there is no loaded parameter state, so the change is neither counted
                // nor forwarded.
                return;
            }

            // check maximum nesting depth of fdt-interface calls (to avoid recursion and stack overflows etc.)
            if (_notifyCount > 3)
            {
                // With four calls already nested, this call returns before the increment, so the
                // counter stays balanced.
                return;
            }

            try
            {
                // The increment sits inside the try, so the finally decrement always matches it,
                // even if the base call or logging throws.
                _notifyCount++;

                // The base notification runs before the _disableProxyEvents check, so it still
                // happens for a proxy that has stopped forwarding.
                base.OnParameterChanged(dtmId, changedParameter);

                if (_disableProxyEvents)
                {
                    LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence035);
                    return;
                }

                // Tell the underlying data container about the change
                try
                {
                    // The change goes out in order: first to the data record under
                    // EventIdChangedParameter (the id that OnDtmDataRecordChanged reacts to), then
                    // as a queued ParameterChanged job for child DTMs, then as the container's
                    // parameter-changed event.
                    DtmData.TriggerDataChangedEvent(Fdt1CommonInterfaces.EventIdChangedParameter, changedParameter);

                    // If the container manager does not implement IDtmContainerEnvironmentFdt1,
                    // the cast throws after the data-changed event has already been triggered.
                    // That exception is logged below.
                    IDtmContainerEnvironmentFdt1 containerEnvironment = (IDtmContainerEnvironmentFdt1)DtmContainerManagerFdt1;
                    containerEnvironment.ChildDtmEventDispatcher.AddChildDtmEventJob(
                        new ChildDtmEventArguments(
                            ChildDtmEventTypes.ParameterChanged,
                            SystemTag));


                    RaiseDtmParameterChangedEvent();

                }
                catch (Exception exc)
                {
                    // A failure in any of the three notifications is logged and swallowed, so the
                    // DTM's callback still returns normally.
                    LogEvent(LogEventTypeEnum.ErrorEvent, DtmContainerResources.DTMPersistence012, exc);
                } 
            }
            finally
            {
                _notifyCount--;
            }
        }

        /// <summary>
        /// Lock a data set for change
        /// <para>
        /// Lock a DTM's dataset in preparation for downloading or updating it. Lock protocol as described for LockTopology().
        /// </para>
        /// </summary>
        /// <param name="dtmId">SystemTag of the DTM to lock</param>
        public override bool LockDataSet(string dtmId)
        {
            // The base result is not used; the return value comes only from the checks below.
            base.LockDataSet(dtmId);

            // sicherheitshalber schauen
            if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
            {
                string logMsg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, Fdt1CommonInterfaces.FunctionNames.LockDataSet, DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.InfoEvent, logMsg);
            }

            if (DtmData == null)
            {
                // With no data record there is nothing to lock, so the lock is reported to the DTM
                // as granted.
                return true;
            }

            if (_disableProxyEvents)
            {
                LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence035);
                return false;
            }

            try
            {
                UserInformation oldLockProperties;
                // The result is whatever DtmData.Lock returns. Exceptions other than
                // DBAdapterRecordLockException reach the caller.
                return DtmData.Lock(out oldLockProperties);
            }
            catch (DBAdapterRecordLockException)
            {
                // A record that is locked elsewhere arrives as DBAdapterRecordLockException. It is
                // logged at info level and answered with false, a refused lock, rather than an
                // error.
                LogEvent(
                    LogEventTypeEnum.InfoEvent,
                    DtmContainerResources.DTMPersistence036);

                return false;
            }
        }

        /// <summary>
        /// Unlock a data set for change
        /// <para>
        /// Unlock a DTM's dataset. Lock protocol as described for LockTopology(). The dtmManager callback will be closed by UnlockTopology().
        /// </para>
        /// </summary>
        /// <param name="dtmId">SystemTag of the DTM to unlock</param>
        public override bool UnlockDataSet(string dtmId)
        {
            base.UnlockDataSet(dtmId);

            // sicherheitshalber schauen
            if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
            {
                string logMsg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, Fdt1CommonInterfaces.FunctionNames.UnlockDataSet, DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.InfoEvent, logMsg);
            }

            if (DtmData == null)
            {
                // As in LockDataSet, with no data record the unlock counts as done.
                return true;
            }

            if (_disableProxyEvents)
            {
                LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence035);
                return false;
            }

            // Once this line is reached, the unlock is always reported as successful. An exception
            // from DtmData.Unlock goes to the caller.
            DtmData.Unlock();
            return true;
        }

        /// <summary>
        /// The function called by a DTM to demand the client to lock and save topology data
        /// <para>
        /// Request to save data while in on-line state. Asynchronous saving should be supported.
        /// Container should start a thread on SaveAttributes(), as it should return immediately, save request return TRUE
        /// </para>
        /// </summary>
        /// <param name="dtmId"> DTM issuing SaveRequest</param>
        public override bool SaveRequest(string dtmId)
        {
            base.SaveRequest(dtmId);

            // sicherheitshalber schauen
            // Workaround, indem dieser Request per ContainerManager an den richtigen DTM umgeleitet wird:
            if (!DtmId.Equals(dtmId, StringComparison.InvariantCultureIgnoreCase))
            {
                string logMsg = String.Format(RuntimeFrameResources.FdtInterfaceCallWithSystemTagOfDifferentDeviceType, Fdt1CommonInterfaces.FunctionNames.SaveRequest, DtmData == null ? null : DtmData.DeviceTypeInfo.Name);
                LogEvent(LogEventTypeEnum.InfoEvent, logMsg);
                // For another DTM's id, the container manager loads that DTM and runs SaveRequest
                // on it. If that ran, its result is returned. Otherwise this instance goes on
                // handling the request as its own.
                FuncResult<bool> processed = DtmContainerManagerFdt1.LoadDtmAndExecute(GuidConverter.StringToGuid(dtmId), instance => instance.SaveRequest(dtmId));

                if (processed.Executed)
                {
                    return processed.Value;
                }
            }

            // SaveRequest ist ausserhalb Offlinemode kontraindiziert
            if (DataAccessMode == DataAccessModeEnum.ReadWriteCached)
            {
                // In ReadWriteCached access mode a save request is refused with false.
                return false;
            }

            // during DTM start (not before the upload is done) ignore SaveRequest
            if ((DtmState < DTMStateMachineEnum.Init) && (DtmState != DTMStateMachineEnum.CreatedAndConnecting))
            {
                // In start-up states below Init, the request is acknowledged with true but nothing
                // is saved. CreatedAndConnecting is the exception and falls through to a real
                // save.
                return true;
            }

            if (DtmData == null)
            {
                return false;
            }

            if (_disableProxyEvents)
            {
                LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence035);
                return false;
            }

            try
            {
                // Any exception from the handler or from the change notification is logged and
                // turned into false.
                _saveRequestHandler.SaveRequest();

                // Don't notify anyone in the middle of disposing, as the other DTMs aren't prepared for disposing
                if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
                {
                    // OnDtmChanged is raised only after the handler returns without throwing, and
                    // never while a dispose is active.
                    _dtmContainerEvents.OnDtmChanged(this, DtmId);
                }
            }
            catch (Exception exc)
            {
                LogEvent(LogEventTypeEnum.ErrorEvent, exc.Message, exc);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Returns an id from the save-request handler. Passing that id to StopDelaySaveRequests
        /// ends this particular delay.
        /// </summary>
        public Guid StartDelaySaveRequests(object sender, string type = null)
        {
            return _saveRequestHandler.StartDelaySaveRequests(sender, type);
        }

        public void StopDelaySaveRequests(Guid requestId)
        {
            _saveRequestHandler.StopDelaySaveRequests(requestId);
        }

        protected void OnDtmChildParameterChanged(string changedPara, bool triggerDataChanged)
        {
            // Local copy captured by the lambda posted below.
            string changedParamClosure = changedPara;
            try
            {
                // The DTM is told directly only when this process holds the record lock or nobody
                // does. If another party holds the lock, the change is only logged and, on
                // request, recorded on the data record.
                if (DtmData.HoldsLock || !DtmData.IsLocked)
                {
                    var eventsClientDtm = Fdt12XDtmObject as IFdtEvents;
                    if (eventsClientDtm != null)
                    {
                        // The callback is posted to the synchronization context rather than called
                        // here. It runs later, and an exception raised inside it is not caught by
                        // the catch below.
                        IocContainer.Resolve<ISynchronizationContext>(true).Post(() =>
                        {
                            LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence030);
                            eventsClientDtm.OnChildParameterChanged(changedParamClosure);
                        });
                    }
                }
                else
                {
                    LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence034);

                    // OnDtmDataRecordChanged passes false, so a child change that came from the
                    // data record is not written back to it.
                    if (triggerDataChanged)
                    {
                        DtmData.TriggerDataChangedEvent(Fdt1CommonInterfaces.EventIdChangedChildParameter, changedParamClosure);
                    }
                }
            }
            catch
            {
                // everything must go on, also when an exception occured on DTM
            }
        }

        /// <summary>
        /// Prepares the DTM for a new, empty dataset. It tries stream persistence first and
        /// property-bag persistence second, and throws DTMFunctionNotSupportedException if the DTM
        /// supports neither.
        /// </summary>
        protected void InvokePersistInitNew()
        {
            var xmlStorageObj = Fdt12XDtmObject as UCOMIPersistStreamInit;
            if (xmlStorageObj != null)
            {
                string logMsg = DtmContainerResources.DTMPersistence022;
                LogEvent(LogEventTypeEnum.InfoEvent, logMsg);
                xmlStorageObj.InitNew();
            }
            else
            {
                var ps2 = Fdt12XDtmObject as UCOMIPersistPropertyBag;
                if (ps2 != null)
                {
                    string logMsg = DtmContainerResources.DTMPersistence022;
                    LogEvent(LogEventTypeEnum.InfoEvent, logMsg);
                    ps2.InitNew();
                }
                else
                {
                    throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMPersistence002);
                }
            }
        }

        protected void InvokePersistLoad(byte[] newData)
        {
            byte[] blob;

            // Only non-empty data is taken as given. Null or a zero-length array makes the DTM
            // load the stored dataset instead.
            if ((newData != null) && (newData.Length > 0))
            {
                blob = newData;
            }
            else
            {
                try
                {
                    blob = DtmData.ReadFdt1Dataset();
                }
                catch (Exception exc)
                {
                    // A failure to read the stored dataset is reported as DTMPersistence006. A
                    // failure while the DTM deserializes is wrapped in DTMException
                    // DTMPersistence003 below.
                    throw RuntimeFrameException.GetCausalException(this, DtmContainerResources.DTMPersistence006, exc);
                }
            }

            try
            {
                LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence024);

                // Setup the package
                DtmBinaryFormatter dtmFmt = new DtmBinaryFormatter(this);

                dtmFmt.Deserialize(Fdt12XDtmObject, blob); 
            }
            catch (Exception exc)
            {
                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence003, exc);
            }
        }

        /// <summary>
        /// Target of the save-request handler. It serializes the DTM object with DtmBinaryFormatter
        /// and writes the bytes to the data record, and it returns silently while proxy events are
        /// disabled.
        /// </summary>
        protected virtual void InvokePersistSave()
        {
            if (_disableProxyEvents)
            {
                LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence035);
                return;
            }

            try
            {
                LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence023);

                // Setup the package
                DtmBinaryFormatter dtmFmt = new DtmBinaryFormatter(this);

                byte[] blob = dtmFmt.Serialize(Fdt12XDtmObject);
                DtmData.WriteFdt1Dataset(blob);
            }
            catch (Exception exc)
            {
                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence001, exc);
            }
        }

        /// <summary>
        /// Disposal on this level only removes the data-record event subscriptions.
        /// </summary>
        protected virtual void InvokePersistDispose()
        {
            UnregisterFromDtmDataEvents();
        }

        protected void InvokeImport(DTMImportExportData dtmImportData, ImportBehavior behavior)
        {
            byte[] tmpdata;
            byte[] indata = dtmImportData.DTMPersistentData;

            // Data in any format other than dtmImportExport is written to the data record as it
            // stands.
            if (dtmImportData.DTMExportFormat != DTMImportExportData.DTMExportFormatEnum.dtmImportExport)
            {
                tmpdata = indata;
            }
            else
            {
                //// Import() and Export() are considered to be a very special admin functions, as they overwrite user data!
                if (!behavior.NotStartDtm)
                {
                    //// We must be in ONLINE mode here
                    if (DtmState != DTMStateMachineEnum.Online)
                    {
                        // Any state other than Online fails here. A state below Online is reported
                        // against Undefined, and one above it against WaitConn.
                        DTMStateEnum tgtState =
                            (DtmState <= DTMStateMachineEnum.Online)
                                ? DTMStateEnum.Undefined
                                : DTMStateEnum.WaitConn;
                        string message =
                            DtmContainerResources.DTMPersistence017 + DtmState;
                        throw new InvalidDTMStateException(this, DtmId, tgtState, message);
                    }

                    var xfrHandler = Fdt12XDtmObject as IDtmImportExport;
                    if (xfrHandler == null)
                    {
                        throw new DTMFunctionNotSupportedException(this, DtmId, DtmContainerResources.DTMPersistence018);
                    }

                    // Setup a volatile memory stream
                    try
                    {
                        // The imported bytes are handed to the DTM as a COM stream. A false result
                        // from Import becomes DTMException DTMPersistence019.
                        using (UComStream importStream = new UComStream(indata))
                        {
                            LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence026);

                            if (!xfrHandler.Import(importStream))
                            {
                                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence019);
                            }
                        }

                        // after the importing from DTM-specific binary-format the data canonicalized
                        // by our own-engine in order to save further storage space

                        LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence023);
                        DtmBinaryFormatter dtmFmt = new DtmBinaryFormatter(this);
                        // After a native import, the DTM's state is serialized again with
                        // DtmBinaryFormatter, so the data record stores the formatter's output and
                        // not the imported bytes.
                        tmpdata = dtmFmt.Serialize(Fdt12XDtmObject);
                    }
                    catch (Exception exc)
                    {
                        // Every failure in this block is wrapped once more as DTMPersistence020,
                        // including the DTMException thrown for a false Import result.
                        throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence020, exc);
                    }
                }
                else
                {
                    // With NotStartDtm the DTM is not involved. The native bytes are stored
                    // unchanged, and the record is marked ImportedButNotStarted.
                    DtmData.ImportedButNotStarted = true;
                    tmpdata = dtmImportData.DTMPersistentData;
                }
            }

            // XferDone imported_data
            DtmData.WriteFdt1Dataset(tmpdata);
        }

        protected DTMImportExportData InvokeExport(ExportType exportType, ExportBehavior behavior)
        {
            IDtmImportExport exportHandler = null;

            // Only ExportType.ImportExport asks the DTM for its native export. Every other type,
            // and a DTM without IDtmImportExport, uses DtmBinaryFormatter.
            if (exportType == ExportType.ImportExport)
            {
                // Unless ExportEvenOnline is set, a native export requires the offline (Configured) state.
                if (!behavior.ExportEvenOnline)
                {
                    // Unless ExportEvenOnline is set, a native export needs Configured. Any other
                    // state throws, with the same target-state choice as in InvokeImport.
                    if (DtmState != DTMStateMachineEnum.Configured)
                    {
                        DTMStateEnum tgtState =
                            (DtmState <= DTMStateMachineEnum.Online)
                                ? DTMStateEnum.Undefined
                                : DTMStateEnum.WaitConn;
                        string message =
                            DtmContainerResources.DTMPersistence014 + DtmState;
                        throw new InvalidDTMStateException(this, DtmId, tgtState, message);
                    }
                }

                exportHandler = Fdt12XDtmObject as IDtmImportExport;

                if (exportHandler == null)
                {
                    LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence027);
                }
            }

            try
            {
                byte[] buf;
                DTMImportExportData.DTMExportFormatEnum fmt;

                if (exportHandler == null)
                {
                    LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence023);
                    DtmBinaryFormatter dtmFmt = new DtmBinaryFormatter(this);

                    DtmPersistenceFormat persistenceFormat;
                    // The persistence interface the formatter used decides the format tag:
                    // PersistStream becomes dtmPersistStream, and anything else becomes
                    // dtmPersistPropertyBag.
                    buf = dtmFmt.Serialize(Fdt12XDtmObject, false, out persistenceFormat);
                    fmt = (persistenceFormat == DtmPersistenceFormat.PersistStream) ?
                        DTMImportExportData.DTMExportFormatEnum.dtmPersistStream
                        : DTMImportExportData.DTMExportFormatEnum.dtmPersistPropertyBag;
                }
                else
                {
                    // Setup a volatile memory stream
                    using (UComStream exportStream = new UComStream(0))
                    {
                        LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence025);

                        if (!exportHandler.Export(exportStream))
                        {
                            throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence015);
                        }

                        // Convert the stream into a normal array and return
                        buf = exportStream.ToArray();
                        // A native export is tagged dtmImportExport. That tag is what makes
                        // InvokeImport hand the bytes back to the DTM's own Import.
                        fmt = DTMImportExportData.DTMExportFormatEnum.dtmImportExport;
                    }
                }

                // The package carries the device type, the DTM id and the XML parameter tag
                // together with the bytes.
                return new DTMImportExportData(DtmData.DeviceTypeInfo, DtmId, DtmData.XmlParameterTag, buf, fmt);
            }
            catch (Exception exc)
            {
                // Every failure is wrapped as DTMPersistence016, including the DTMException thrown
                // for a false Export result.
                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence016, exc);
            }
        }

        protected bool InvokeIsDirty(bool saveAndRefreshIfNecessary)
        {
            try
            {
                //// because we have no other source than our own data buffer that signalizes 
                //// the dirty state, we simply return as undirty, if there is no valid data
                if (DtmState < DTMStateMachineEnum.Init)
                {
                    return false;
                }

                LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence028);
                if (saveAndRefreshIfNecessary)
                {
                    UpdateCachedDtmParametersXml(); // save the current state
                }

                // check and return the changed flag
                XmlNamespaceManager nsman;
                // The dirty state is the DtmChanged attribute on the root of the parameter XML,
                // and only the exact AttributeValueTrue counts as dirty. If the attribute is
                // absent, reading Value throws, and the exception is wrapped as DTMPersistence004.
                XmlDocument xml = GetDtmParametersXml(out nsman);
                nsman.AddNamespace(Fdt1CommonInterfaces.NamespacePrefixCommDtm, Fdt1CommonInterfaces.DefinitionXmlSchemaNamespaceForCommDtmDocument);
                nsman.AddNamespace(Fdt1CommonInterfaces.NamespacePrefixGsddtm, Fdt1CommonInterfaces.DefinitionXmlSchemaNamespaceForGsdDtmDocument);
                nsman.AddNamespace(Fdt1CommonInterfaces.NamespacePrefixProductDtm, Fdt1CommonInterfaces.DefinitionXmlSchemaNamespaceForProductDtmDocument);
                string dtmchanged = xml.DocumentElement.GetAttributeNode(Fdt1CommonInterfaces.AttributeNameDtmChanged).Value;
                string logValue = DtmContainerResources.DTMPersistence029 + dtmchanged;
                LogEvent(LogEventTypeEnum.InfoEvent, logValue);

                return (dtmchanged == Fdt1CommonInterfaces.AttributeValueTrue);
            }
            catch (Exception exc)
            {
                throw new DTMException(this, DtmId, DtmContainerResources.DTMPersistence004, exc);
            }
        }

        protected void RaiseDtmParameterChangedEvent()
        {
            // Don't notify anyone in the middle of disposing, as the other DTMs aren't prepared for disposing
            if (DtmContainerState != DtmContainerState.DisposeCurrentlyActive)
            {
                // Raised from OnParameterChanged and from OnDtmDataRecordChanged. It is skipped
                // while a dispose is active.
                _dtmContainerEvents.OnDtmParameterChanged(this, DtmId);
            }
        }

        protected void RaiseDtmRecordLockEvent(UserInformation oldLockProperties)
        {
            // The true flag marks a lock. RaiseDtmRecordUnlockEvent sends the same event with
            // false.
            _dtmContainerEvents.OnDtmLockChanged(this, DtmId, true, oldLockProperties);
        }

        protected void RaiseDtmRecordUnlockEvent(UserInformation oldLockProperties)
        {
            _dtmContainerEvents.OnDtmLockChanged(this, DtmId, false, oldLockProperties);
        }

        /// <summary>
        /// The same three handler methods must be removed in UnregisterFromDtmDataEvents, otherwise
        /// the data record keeps this instance reachable.
        /// </summary>
        protected override void RegisterForDtmDataEvents(IDtmData dtmData)
        {
            dtmData.Locked += OnDtmDataLocked;
            dtmData.Unlocked += OnDtmDataUnlocked;
            dtmData.RecordChanged += OnDtmDataRecordChanged;
        }

        protected override void UnregisterFromDtmDataEvents()
        {
            IDtmData dtmData;
            try
            {
                // If reading DtmData throws, the instance is treated as having no record, and
                // nothing is unsubscribed.
                dtmData = DtmData;
            }
            catch
            {
                dtmData = null;
            }
            if (dtmData == null)
                return;

            dtmData.Locked -= OnDtmDataLocked;
            dtmData.Unlocked -= OnDtmDataUnlocked;
            dtmData.RecordChanged -= OnDtmDataRecordChanged;
        }

        private void OnDtmDataLocked(object dtmDataSender, UserInformation oldLockProperties)
        {
            // Outside a multi-user environment, lock changes are not forwarded at all.
            if (Environment.MultiUserEnvironment == null)
            {
                return;
            }

            try
            {
                var dtm = Fdt12XDtmObject;
                if (dtm == null)
                    return;

                var eventsClientDtm = dtm as IFdtEvents;
                if (eventsClientDtm == null)
                    return;

                LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence031);
                // The DTM receives the user name of the previous lock holder. If the DTM object is
                // missing or lacks IFdtEvents, the container lock event is not raised either.
                eventsClientDtm.OnLockDataSet(DtmId, oldLockProperties.UserName);
                RaiseDtmRecordLockEvent(oldLockProperties);
            }
            catch (Exception exc)
            {
                LogEvent(
                    LogEventTypeEnum.ErrorEvent, DtmContainerResources.DTMPersistence009, exc);
            }
        }

        private void OnDtmDataUnlocked(object dtmDataSender, UserInformation oldLockProperties)
        {
            // As with locking, nothing is forwarded without a multi-user environment.
            IMultiUserEnvironment multiUserEnv = Environment.MultiUserEnvironment;

            if (multiUserEnv == null)
            {
                return;
            }

            try
            {
                var dtm = Fdt12XDtmObject;
                if (dtm == null)
                    return;

                var eventsClientDtm = dtm as IFdtEvents;
                if (eventsClientDtm == null)
                    return;

                LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence032);

                // The DTM may refuse the unlock. The environment is then asked whether
                // synchronization failed: if so, this DTM is disposed through the container
                // manager; if not, _disableProxyEvents is set so the proxy stops serving the DTM.
                bool isUnlockingAllowed = eventsClientDtm.OnUnlockDataSet(DtmId, oldLockProperties.UserName);
                
                if (isUnlockingAllowed == false)
                {
                    LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence007);

                    bool isSynchronizationFailed = multiUserEnv.DTMDataSynchronizationFailed(DtmId);

                    if (isSynchronizationFailed == true)
                    {
                        LogEvent(LogEventTypeEnum.WarningEvent, DtmContainerResources.DTMPersistence008);
                        DtmContainerManagerFdt1.DisposeDtm(SystemTag, true, true);
                    }
                    else
                    {
                        _disableProxyEvents = true;
                    }
                }

                // The container unlock event is raised whether or not the DTM accepted the unlock.
                RaiseDtmRecordUnlockEvent(oldLockProperties);
            }
            catch (Exception exc)
            {
                LogEvent(
                    LogEventTypeEnum.ErrorEvent, DtmContainerResources.DTMPersistence010, exc);
            }
        }

        private void OnDtmDataRecordChanged(object dtmDataSender, UserInformation newLockProperties, string eventId, string changedParameter)
        {
            if (Environment.MultiUserEnvironment == null)
            {
                return;
            }

            try
            {
                // Dispatch on the event id. EventIdChangedParameter goes to the DTM's
                // OnParameterChanged and raises the container event, EventIdChangedChildParameter
                // goes to OnDtmChildParameterChanged, and any other id, or null, is ignored.
                if (eventId == null)
                    return;
                if (eventId == Fdt1CommonInterfaces.EventIdChangedParameter)
                {
                    var dtm = Fdt12XDtmObject;
                    if (dtm == null)
                        return;
                    var eventsClientDtm = dtm as IFdtEvents;
                    if (eventsClientDtm == null)
                        return;
                    LogEvent(LogEventTypeEnum.InfoEvent, DtmContainerResources.DTMPersistence033);
                    eventsClientDtm.OnParameterChanged(DtmId, changedParameter);
                    RaiseDtmParameterChangedEvent();
                }
                else if (eventId == Fdt1CommonInterfaces.EventIdChangedChildParameter)
                {
                    // false keeps the child change from being triggered on the data record again.
                    OnDtmChildParameterChanged(changedParameter, false);
                }
            }
            catch (Exception exc)
            {
                LogEvent(
                    LogEventTypeEnum.ErrorEvent, DtmContainerResources.DTMPersistence011, exc);
            }
        }
    }
}
