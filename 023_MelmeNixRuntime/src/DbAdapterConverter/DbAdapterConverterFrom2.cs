/*
 * Converts a legacy project database into a new project record created through the second database
 * adapter. It copies DTM records first, then topology nodes, then project-level data, converting
 * engineering and instance data on the way. BeginConvert runs this on a background thread over a
 * project file opened through the legacy adapter; CancelConvert stops it and EndConvert waits for
 * it. Convert does the same work synchronously on an already open legacy record. Initialize must
 * come first, as both paths use the adapters it stores. Progress, success and the async result
 * live in fields each run resets or replaces, and every run logs its start and end and finishes
 * through SetComplete.
 */
using System;
using System.Linq;
using System.Text;

using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.DbAdapterConverter.BackwardCompatibility;
using MelmeNix.Runtime.Data;
using Fdt;
using System.IO;
using System.Threading;

namespace MelmeNix.Runtime.DbAdapterConverter
{
    /// <summary>
    /// Conversion of a FDT1 project database to a FDT2 ProjectRecord.
    /// </summary>
    internal class DbAdapterConverterFrom2 : IDbAdapterConverter
    {
        private readonly IEngineeringDataConverter _engineeringDataConverter = RuntimeFactory.CreateEngineeringDataConverter();
        private readonly IDtmInstanceDataConverter _dtmInstanceDataConverter = RuntimeFactory.CreateDtmInstanceDataConverterFrom3();
        /// <summary>
        /// Fixed id of the instance data record that receives each DTM's converted legacy instance
        /// data.
        /// </summary>
        private const string Fdt1InstanceDataId = "51CEA9DB-B5F5-4BE0-9B38-87E728EF7D88";

        private DbAdapterConverter.BackwardCompatibility.IDBAdapter _fdt1DbAdapter;
        private IDBAdapter2 _fdt2DbAdapter;
        /// <summary>
        /// Replaced by each BeginConvert or Convert call; the record loops read its Canceled flag,
        /// and progress and completion are reported through it.
        /// </summary>
        private ConvertAsyncResult _asyncResult;

        private bool _isSuccess;
        private int _progress;
        /// <summary>
        /// Number of progress steps: one per DTM record, one per topology record, plus two, so the
        /// running count stays one below it at the end of a successful run.
        /// </summary>
        private int _totalProgress;
        private string _logFileName;

        #region IDbAdapterConverter Implementation

        /// <summary>
        /// Bundles the three arguments so they can travel through the single object parameter of a
        /// parameterized thread start.
        /// </summary>
        private sealed class ConvertParameterHelper
        {
            public ConvertParameterHelper(string fdt1ProjectFile, string fdt2ProjectFile, string fdt2ProjectName)
            {
                Fdt1ProjectFile = fdt1ProjectFile;
                Fdt2ProjectFile = fdt2ProjectFile;
                Fdt2ProjectName = fdt2ProjectName;
            }

            public string Fdt1ProjectFile { get; private set; }
            public string Fdt2ProjectFile { get; private set; }
            public string Fdt2ProjectName { get; private set; }
        }

        void IDbAdapterConverter.Initialize(IDBAdapter2 databaseAdapter2, object databaseAdapter)
        {
            _fdt1DbAdapter = new GenericDBAdapter(databaseAdapter);
            _fdt2DbAdapter = databaseAdapter2;
        }

        IAsyncResult IDbAdapterConverter.BeginConvert(string fdt1ProjectFile, string fdt2ProjectFile,
                                                      string fdt2ProjectName, ProgressCallback progress,
                                                      AsyncCallback callback, object asyncState)
        {
            // Created before the thread starts, so the caller can cancel or wait on it as soon as
            // it is returned.
            _asyncResult = new ConvertAsyncResult(asyncState, progress, callback);

            var parameterHelper = new ConvertParameterHelper(fdt1ProjectFile, fdt2ProjectFile, fdt2ProjectName);
            Thread thread = new Thread(Convert);
            thread.Name = "Convert Project Database Thread";
            thread.IsBackground = true;
            // The worker takes over the caller's UI culture so culture-dependent text it produces
            // matches the calling thread.
            thread.CurrentUICulture = Thread.CurrentThread.CurrentUICulture;
            // Start hands parameterHelper to Convert(object) on the new thread; IsBackground lets
            // the process exit without waiting for it.
            thread.Start(parameterHelper);

            return _asyncResult;
        }

        void IDbAdapterConverter.CancelConvert(IAsyncResult asyncResult)
        {
            // Only sets the flag; the worker sees it at its next check, so the record in progress
            // is still finished before the run stops.
            lock (asyncResult)
            {
                //trigger cancel
                ConvertAsyncResult convertAsyncResult = (ConvertAsyncResult)asyncResult;
                convertAsyncResult.Canceled = true;
            }
        }

        bool IDbAdapterConverter.EndConvert(IAsyncResult asyncResult)
        {
            if (asyncResult == null)
                throw new ArgumentNullException("asyncResult");

            // Blocks until SetComplete signals the handle, then reads the success flag it stored;
            // the result must be the ConvertAsyncResult from BeginConvert, or the cast fails.
            asyncResult.AsyncWaitHandle.WaitOne();
            ConvertAsyncResult convertAsyncResult = (ConvertAsyncResult)asyncResult;

            return convertAsyncResult.Success;
        }

        IProjectRecord2 IDbAdapterConverter.Convert(object projectRecord, string fdt2ProjectName, ProgressCallback progressCallback, AsyncCallback asyncCallback, object asyncState)
        {
            // Accepts any object, but it must implement the legacy project record interface, else
            // ArgumentException.
            var fdt1ProjectRecord = projectRecord as BackwardCompatibility.IProjectRecord;
            if (fdt1ProjectRecord == null)
            {
                throw new ArgumentException(string.Format("{0} should implement the interface {1}", "projectRecord", "IProjectRecord"));
            }

            IProjectRecord2 fdt2ProjectRecord = null;

            _logFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "FdtCONTAINER3 Conversion Log.txt");
            string conversionLog = String.Format("Conversion Started {0} {1}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString());

            _asyncResult = new ConvertAsyncResult(asyncState, progressCallback, asyncCallback);
            // Cancellation is reset here; this path checks the flag only inside the two record
            // loops.
            _asyncResult.Canceled = false;

            WriteToLogFile(conversionLog);

            try
            {
                UserInformation userInformation = new UserInformation();

                _progress = 0;
                InvokeProgressCallback(_progress);

                // Worked example: 3 DTMs and 2 nodes give 7 steps. The records report 14, 28, 42,
                // 57 and 71 percent, and the step before project data reports 85. Since 6 is not
                // 7, a final 100 follows. With no records the total is 2, so the division never
                // sees zero.
                _totalProgress = fdt1ProjectRecord.DTMTable.Count() + fdt1ProjectRecord.TopologyTable.Count() + 2;

                // Created before any copying, so after a later failure a partly filled record is
                // returned; if the failure comes before this call the result is null.
                fdt2ProjectRecord = _fdt2DbAdapter.CreateNewProjectRecord(fdt2ProjectName, userInformation);

                AddDtmRecordsIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);
                AddTopologyRecordsIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);

                ++_progress;
                int percentage = _progress * 100 / _totalProgress;
                InvokeProgressCallback(percentage);

                SaveDataIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);

                _isSuccess = true;

                if (_progress != _totalProgress)
                {
                    InvokeProgressCallback(100);
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged, not rethrown; the outcome reaches the caller only through
                // the success flag on the async result.
                _isSuccess = false;
                LogException(ex);
            }

            conversionLog = String.Format("Conversion Ended {0} {1}\nSuccess = {2}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString(), _isSuccess);

            WriteToLogFile(conversionLog);

            // Completion is signalled after a failure too, so waiting callers and the async
            // callback are released either way.
            SetComplete();

            // The record is returned without being disposed, unlike the threaded path below.
            return fdt2ProjectRecord;
        }

        private void Convert(object convertParameterHelper)
        {

            _logFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "FdtCONTAINER3 Conversion Log.txt");
            string conversionLog = String.Format("Conversion Started {0} {1}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString());

            WriteToLogFile(conversionLog);

            try
            {
                var convertParameters = (ConvertParameterHelper)convertParameterHelper;
                var fdt1ProjectFile = convertParameters.Fdt1ProjectFile;
                var fdt2ProjectName = convertParameters.Fdt2ProjectName;

                UserInformation[] competitiveUser;
                UserInformation userInformation = new UserInformation();

                _isSuccess = false;
                _progress = 0;
                InvokeProgressCallback(_progress);
                // The using blocks dispose both records even when a step throws, the new one
                // first.
                using (var fdt1ProjectRecord = _fdt1DbAdapter.GetProjectRecord(fdt1ProjectFile, userInformation, DataAccessModeEnum.read, out competitiveUser))
                {
                    // Same step count as the synchronous path; see the worked example there.
                    _totalProgress = fdt1ProjectRecord.DTMTable.Count() + fdt1ProjectRecord.TopologyTable.Count() + 2;

                    using (var fdt2ProjectRecord = _fdt2DbAdapter.CreateNewProjectRecord(fdt2ProjectName, userInformation))
                    {
                        AddDtmRecordsIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);

                        // Cancellation is checked between phases and inside each record loop; a
                        // canceled run leaves _isSuccess false.
                        if (!_asyncResult.Canceled)
                        {
                            AddTopologyRecordsIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);
                        }

                        if (!_asyncResult.Canceled)
                        {
                            ++_progress;
                            int percentage = _progress * 100 / _totalProgress;
                            InvokeProgressCallback(percentage);

                            SaveDataIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);
                        }

                        if (!_asyncResult.Canceled)
                        {
                            _isSuccess = true;

                            if (_progress != _totalProgress)
                            {
                                InvokeProgressCallback(100);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any failure, including one from opening or creating a record, is only logged;
                // the using blocks have already disposed what was opened.
                _isSuccess = false;
                LogException(ex);
            }

            conversionLog = String.Format("Conversion Ended {0} {1}\nSuccess = {2}",
                                                            DateTime.Now.ToShortDateString(),
                                                            DateTime.Now.ToLongTimeString(),
                                                            _isSuccess);

            WriteToLogFile(conversionLog);
            SetComplete();
        }

        /// <summary>
        /// Writes each exception of the inner-exception chain, outermost first, with its message
        /// and stack trace, as one log entry.
        /// </summary>
        private void LogException(Exception exception)
        {
            StringBuilder logEntry = new StringBuilder();
            logEntry.AppendLine("An exception occured.");
            Exception currentException = exception;
            while (currentException != null)
            {
                logEntry.AppendLine(currentException.Message);
                logEntry.AppendLine(currentException.StackTrace);
                logEntry.AppendLine();
                currentException = currentException.InnerException;
            }
            logEntry.AppendLine();
            WriteToLogFile(logEntry.ToString());
        }

        private void WriteToLogFile(string log)
        {
            if (string.IsNullOrEmpty(_logFileName))
                return;

            try
            {
                // Opened in append mode, so every run adds to the same file; failures to write are
                // ignored and the conversion carries on.
                StreamWriter sw = new StreamWriter(_logFileName, true);
                sw.WriteLine(log);
                sw.Close();
            }
            catch (Exception)
            {
                //do not display a message (e.g. another application could have opened the file)
            }
        }

        private void SetComplete()
        {
            // Result fields are set before the handle is signalled, so EndConvert reads the final
            // Success once WaitOne returns; the async callback runs last, on whichever thread ran
            // the conversion.
            _asyncResult.IsCompleted = true;
            _asyncResult.Success = _isSuccess;

            // The handle is cast to EventWaitHandle so Set can be called on it.
            var waitHandle = (EventWaitHandle)_asyncResult.AsyncWaitHandle;
            if (waitHandle != null)
            {
                waitHandle.Set();
            }
            InvokeAsyncCallback();
        }

        private void InvokeAsyncCallback()
        {
            if (_asyncResult.AsyncCallback != null)
            {
                _asyncResult.AsyncCallback.Invoke(_asyncResult);
            }
        }

        private void InvokeProgressCallback(int percentComplete)
        {
            if (_asyncResult.Progress != null)
            {
                // Only the percentage is passed; the second argument is always null.
                _asyncResult.Progress.Invoke(new ProgressInfo(percentComplete), null);
            }
        }

        /// <summary>
        /// Copies project-level data while holding the new record's lock. Custom attributes are
        /// optional, and a failure reading or saving them is swallowed. Engineering data goes
        /// through the converter, and any failure there propagates to the caller's catch.
        /// </summary>
        private void SaveDataIntoFdt2ProjectRecord(BackwardCompatibility.IProjectRecord projectRecord, IProjectRecord2 fdt2ProjectRecord,
                              UserInformation userInformation)
        {
            UserInformation lockedByUser;
            fdt2ProjectRecord.Lock(userInformation, out lockedByUser);

            try
            {
                string customAttributes = projectRecord.LoadCustomAttributes(projectRecord.ProjectID);
                fdt2ProjectRecord.SaveCustomAttributes(customAttributes);
            }
            catch (Exception)
            {
                //Error while trying to load custom attributes from the Database->
                //no data stored
            }

            byte[] engineeringData = projectRecord.LoadEngineeringData(projectRecord.ProjectID);
            byte[] fdt2EngineeringData = _engineeringDataConverter.ConvertProjectEngineeringData(engineeringData);
            fdt2ProjectRecord.SaveEngineeringData(fdt2EngineeringData);

            fdt2ProjectRecord.Unlock();
        }


        /// <summary>
        /// For each legacy node in index order, this checks cancellation and counts a progress
        /// step. It then adds the node id to the new topology table and fetches the new record by
        /// that id. Under that record's lock it saves the converted engineering data and, if
        /// readable, the custom attributes.
        /// </summary>
        private void AddTopologyRecordsIntoFdt2ProjectRecord(BackwardCompatibility.IProjectRecord projectRecord, IProjectRecord2 fdt2ProjectRecord,
                                                 UserInformation userInformation)
        {
            UserInformation lockedByUser;
            ITopologyRecord topologyRecord;
            int topologyRecordCount = projectRecord.TopologyTable.Count();
            int i;
            for (i = 0; i < topologyRecordCount; i++)
            {
                if (_asyncResult.Canceled)
                {
                    break;
                }
                // The step is counted before the node is copied, so the reported percentage
                // includes the node in progress.
                ++_progress;
                int percentage = _progress * 100 / _totalProgress;
                InvokeProgressCallback(percentage);

                topologyRecord = projectRecord.TopologyTable[i];
                string nodeId = topologyRecord.NodeID;
                fdt2ProjectRecord.TopologyTable.Add(nodeId);

                byte[] engineeringData = topologyRecord.LoadEngineeringData(nodeId);

                ITopologyRecord2 fdt2TopologyRecord = fdt2ProjectRecord.TopologyTable[nodeId];

                fdt2TopologyRecord.Lock(userInformation, out lockedByUser);
                byte[] fdt2TopologyEngineeringData = _engineeringDataConverter.ConvertTopologyNodeEngineeringData(engineeringData);
                fdt2TopologyRecord.SaveEngineeringData(fdt2TopologyEngineeringData);

                try
                {
                    string topologyCustomAttributes = topologyRecord.LoadCustomAttributes(nodeId);
                    fdt2TopologyRecord.SaveCustomAttributes(topologyCustomAttributes);
                }
                catch (Exception)
                {
                    //Error while trying to load custom attributes from the Database->
                    //no data stored
                }

                fdt2TopologyRecord.Unlock();
            }
        }

        /// <summary>
        /// Same per-record pattern as the topology copy, plus the DTM's legacy instance data, which
        /// is converted and written into a new instance data record under Fdt1InstanceDataId.
        /// </summary>
        private void AddDtmRecordsIntoFdt2ProjectRecord(BackwardCompatibility.IProjectRecord projectRecord, IProjectRecord2 fdt2ProjectRecord,
                                           UserInformation userInformation)
        {
            UserInformation lockedByUser;
            IDTMRecord dtmRecord;
            int dtmRecordCount = projectRecord.DTMTable.Count();
            for (int i = 0; i < dtmRecordCount; i++)
            {
                if (_asyncResult.Canceled)
                {
                    break;
                }
                ++_progress;
                int percentage = _progress * 100 / _totalProgress;
                InvokeProgressCallback(percentage);

                dtmRecord = projectRecord.DTMTable[i];
                string dtmId = dtmRecord.DTMID;
                fdt2ProjectRecord.DTMTable.Add(dtmId);

                byte[] engineeringData = dtmRecord.LoadEngineeringData(dtmId);

                IDTMRecord2 fdt2DtmRecord = fdt2ProjectRecord.DTMTable[dtmId];

                fdt2DtmRecord.Lock(userInformation, out lockedByUser);
                byte[] fdt2EngineeringData = _engineeringDataConverter.ConvertDtmEngineeringData(engineeringData);
                fdt2DtmRecord.SaveEngineeringData(fdt2EngineeringData);

                // save instance data

                byte[] instanceData = dtmRecord.LoadDTMData(dtmId);
                byte[] fdt2InstanceData = _dtmInstanceDataConverter.ConvertFdt1DtmInstanceData(instanceData);

                // The instance data collection has its own lock, taken and released while the DTM
                // record's lock is still held.
                fdt2DtmRecord.InstanceData.Lock(userInformation, out lockedByUser);
                // AddRecord and the indexer on the next line use the same fixed id, so the record
                // written to is the one just added.
                fdt2DtmRecord.InstanceData.AddRecord(Fdt1InstanceDataId);
                IDTMInstanceDataRecord fdt2DtmInstanceDataRecord = fdt2DtmRecord.InstanceData[Fdt1InstanceDataId];
                fdt2DtmInstanceDataRecord.WriteData(fdt2InstanceData);
                fdt2DtmRecord.InstanceData.Unlock();

                try
                {
                    string dtmCustomAttributes = dtmRecord.LoadCustomAttributes(dtmId);
                    fdt2DtmRecord.SaveCustomAttributes(dtmCustomAttributes);
                }
                catch (Exception)
                {
                    //Error while trying to load custom attributes from the Database->
                    //no data stored
                }

                fdt2DtmRecord.Unlock();
            }
        }
        #endregion
    }
}
