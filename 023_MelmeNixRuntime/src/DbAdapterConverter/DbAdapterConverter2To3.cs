/*
 * Copies a project database from the older adapter interface into a new IDBAdapter2 project
 * record: DTM records first, then topology nodes, then project level custom attributes and
 * engineering data. All engineering data passes through EngineeringDataConverter2To3. BeginConvert
 * runs this on a background thread against a project file; CancelConvert sets a flag checked
 * between steps, and EndConvert blocks for the outcome. The synchronous Convert does the same for
 * a record the caller has already opened. Both paths share the result object, progress counters,
 * success flag and log file name held in fields, so a new conversion replaces the previous one's
 * state. Initialize must run before either path, because the adapters are used without checks.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using System.IO;
using System.Text;
using Fdt;
using Fdt2 = MelmeNix.Runtime.Callbacks;
using Fdt1InterfaceVersion = MelmeNix.Runtime.DbAdapterConverter.BackwardCompatibility;
using Fdt.FrameComponent.Utilities;

namespace MelmeNix.Runtime.DbAdapterConverter
{
    internal class DbAdapterConverter2To3 : IDbAdapterConverter
    {
        #region IDbAdapterConverter Implementation

        /// <summary>
        /// Wraps the untyped adapter for the old interface in GenericDBAdapter; the new adapter is
        /// kept as given.
        /// </summary>
        void IDbAdapterConverter.Initialize(Fdt2.IDBAdapter2 databaseAdapter2, object databaseAdapter)
        {
            _fdt1DbAdapter = new Fdt1InterfaceVersion.GenericDBAdapter(databaseAdapter);
            _fdt2DbAdapter = databaseAdapter2;
        }

        IAsyncResult IDbAdapterConverter.BeginConvert(string fdt1ProjectFile, string fdt2ProjectFile, string fdt2ProjectName,
                                          ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The result object is stored in the field before the thread starts, because Convert
            // reads the cancel flag and the callbacks from it.
            _asyncResult = new ConvertAsyncResult(asyncState, progress, callback);

            // As a background thread it does not keep the process alive. It takes the caller's UI
            // culture, so any culture dependent text it produces matches the caller's.
            var threadEntry = new Thread(Convert)
            {
                Name = "Convert Project Database Thread",
                IsBackground = true,
                CurrentUICulture = Thread.CurrentThread.CurrentUICulture
            };
            threadEntry.Start(new ConvertParameterHelper(fdt1ProjectFile, fdt2ProjectFile, fdt2ProjectName));

            return _asyncResult;
        }

        void IDbAdapterConverter.CancelConvert(IAsyncResult asyncResult)
        {
            // The flag takes effect only at the next check between records or steps.
            lock (asyncResult)
            {
                ConvertAsyncResult convertAsyncResult = (ConvertAsyncResult)asyncResult;
                convertAsyncResult.Canceled = true;
            }
        }

        bool IDbAdapterConverter.EndConvert(IAsyncResult asyncResult)
        {
            if (asyncResult == null)
            {
                throw new ArgumentNullException("asyncResult");
            }

            // Blocks until SetComplete signals the handle. Success is set before that, so the
            // value read here is final.
            asyncResult.AsyncWaitHandle.WaitOne();

            var convertAsyncResult = (ConvertAsyncResult)asyncResult;
            return convertAsyncResult.Success;
        }

        Fdt2.IProjectRecord2 IDbAdapterConverter.Convert(Fdt1InterfaceVersion.IProjectRecord projectRecord, string fdt2ProjectName, ProgressCallback progressCallback, AsyncCallback asyncCallback, object asyncState)
        {
            // On failure this stays null if the exception came before the record was created;
            // otherwise the partly filled record is returned. Unlike the thread path, the record
            // is not disposed here.
            Fdt2.IProjectRecord2 fdt2ProjectRecord = null;

            _logFileName = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), 
                                                  "FdtCONTAINER3 Conversion Log.txt");

            string log = string.Format("Conversion Started {0} {1}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString());
         
            // A new result object with Canceled false, so a cancel on an earlier conversion does
            // not carry over.
            _asyncResult = new ConvertAsyncResult(asyncState, progressCallback, asyncCallback) { Canceled = false };
            
            WriteToLogFile(log);

            try
            {
                UserInformation userInformation = new UserInformation();
        
                _progress = 0;
                InvokeProgressCallback(_progress);
            
                // Worked example: 3 DTMs and 2 nodes give a total of 7. The records advance
                // progress to 5 and the project step to 6, which reports 6 * 100 / 7 = 85 with
                // integer division.
                _totalProgress = projectRecord.DTMTable.Count() + projectRecord.TopologyTable.Count() + 2;

                fdt2ProjectRecord = _fdt2DbAdapter.CreateNewProjectRecord(fdt2ProjectName, userInformation);
                AddDtmRecordsIntoFdt2ProjectRecord(projectRecord, fdt2ProjectRecord, userInformation);
                AddTopologyRecordsIntoFdt2ProjectRecord(projectRecord, fdt2ProjectRecord, userInformation);
                _progress++;
                int percentComplete = (_progress) * 100 / _totalProgress;
                InvokeProgressCallback(percentComplete);
                SaveDataIntoFdt2ProjectRecord(projectRecord, fdt2ProjectRecord, userInformation);

                _isSuccess = true;

                // In the example progress ends at 6, not 7, so 100 is reported here to close the
                // bar.
                if (_progress != _totalProgress)
                {
                    // 조정되지 않은 값에 대한 강제 종료 방어 로직
                    InvokeProgressCallback(100);
                }
            }
            catch (Exception exception)
            {
                // Any exception is logged and ends as Success false. SetComplete still runs, so
                // waiters and the callback are released.
                _isSuccess = false;
                LogException(exception);
            }

            log = string.Format("Conversion Ended {0} {1}\nSuccess = {2}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString(), _isSuccess);
          
            WriteToLogFile(log);

            SetComplete();
            return fdt2ProjectRecord;

        }
        #endregion

        #region Convert

        private void Convert(object convertParameterHelper)
        {
            _logFileName = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), 
                                                  "FdtCONTAINER3 Conversion Log.txt");

            string log = string.Format("Conversion Started {0} {1}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString());
            WriteToLogFile(log);
        
            try
            {
                ConvertParameterHelper convertParameters = (ConvertParameterHelper)convertParameterHelper;
                string fdt1ProjectFile = convertParameters.Fdt1ProjectFile;
                string fdt2ProjectName = convertParameters.Fdt2ProjectName;

                UserInformation[] users;
                UserInformation userInformation = new UserInformation();
                _isSuccess = false;
                _progress = 0;
                InvokeProgressCallback(_progress);

                // Both records are disposed by the using blocks when conversion ends or fails,
                // before the end log and SetComplete.
                using (var fdt1ProjectRecord = _fdt1DbAdapter.GetProjectRecord(fdt1ProjectFile, userInformation, DataAccessModeEnum.read, out users))
                {
                    _totalProgress = fdt1ProjectRecord.DTMTable.Count() + fdt1ProjectRecord.TopologyTable.Count() + 2;
                    using (var fdt2ProjectRecord = _fdt2DbAdapter.CreateNewProjectRecord(fdt2ProjectName, userInformation)) 
                    {
                         // DTM Data

                        AddDtmRecordsIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);

                        // Node Data
                        if (!_asyncResult.Canceled)
                        {
                            // Each step after the DTM records is skipped once cancel is set. A run
                            // seen as canceled at the final check never sets success, so it
                            // reports Success false.
                            AddTopologyRecordsIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);
                        }
                       
                        // Project Data
                        if (!_asyncResult.Canceled)
                        {
                            _progress++;
                            int percentComplete = (_progress) * 100 / _totalProgress;
                            InvokeProgressCallback(percentComplete);
                            SaveDataIntoFdt2ProjectRecord(fdt1ProjectRecord, fdt2ProjectRecord, userInformation);
                        }

                        if (!_asyncResult.Canceled)
                        {
                            _isSuccess = true;

                            if (_progress != _totalProgress)  // 조정되지 않은 값에 대한 강제 종료 방어 로직
                            {
                                InvokeProgressCallback(100);
                            }
                        }
                    }
                }
            }
            catch (Exception exception)
            {
                _isSuccess = false;
                LogException(exception);
            }
            
            log = string.Format("Conversion Ended {0} {1}\nSuccess = {2}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString(), _isSuccess);
            WriteToLogFile(log);

            SetComplete();
        }

        private void LogException(Exception exception)
        {
            StringBuilder logBuilder = new StringBuilder();

            logBuilder.AppendLine("An exception occured.");

            // Walks the inner exception chain, writing the message and stack trace for each level.
            for (Exception e = exception; e != null; e = e.InnerException)
            {
                logBuilder.AppendLine(e.Message);
                logBuilder.AppendLine(e.StackTrace);
                logBuilder.AppendLine();
            }

            logBuilder.AppendLine();

            WriteToLogFile(logBuilder.ToString());
        }

        private void WriteToLogFile(string log)
        {
            if (string.IsNullOrEmpty(_logFileName))
            {
                return;
            }

            try
            {
                // Opens the file in append mode for each message. Any failure is swallowed, so
                // logging never stops a conversion.
                StreamWriter logFile = new StreamWriter(_logFileName, true);
                logFile.WriteLine(log);
                logFile.Close();
            }
            catch (Exception)
            {
            }
        }

        private void SetComplete()
        {
            // IsCompleted and Success are set before the handle is signaled, so EndConvert never
            // reads them early. The callback runs last, on whichever thread ran the conversion.
            _asyncResult.IsCompleted = true;
            _asyncResult.Success = _isSuccess;

            // The direct cast assumes the handle is an EventWaitHandle; a null handle is skipped.
            EventWaitHandle wait = (EventWaitHandle)_asyncResult.AsyncWaitHandle;
            if (wait != null)
            {
                wait.Set();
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
                // Progress is reported as a whole percent, and the second argument is always null.
                _asyncResult.Progress(new ProgressInfo(percentComplete), null);
            }

        }
        #endregion

        #region Helper "Save" methods
        private void SaveDataIntoFdt2ProjectRecord(Fdt1InterfaceVersion.IProjectRecord projectRecord, Fdt2.IProjectRecord2 fdt2ProjectRecord, UserInformation userInformation)
        {
            UserInformation old;
            // The project record is locked with the converting user for both writes. The previous
            // lock holder returned in old is not used.
            fdt2ProjectRecord.Lock(userInformation, out old);

            try
            {
                // Custom attributes are optional: any failure to load or save them is ignored,
                // while engineering data errors end the conversion.
                string customAttributes = projectRecord.LoadCustomAttributes(projectRecord.ProjectID);
                fdt2ProjectRecord.SaveCustomAttributes(customAttributes);
            }
            catch (Exception)
            {
            }

            byte[] fdt1EngineeringData = projectRecord.LoadEngineeringData(projectRecord.ProjectID);
            byte[] fdt3engineeringData = _engineeringDataConverter.ConvertProjectEngineeringData(fdt1EngineeringData);
            fdt2ProjectRecord.SaveEngineeringData(fdt3engineeringData);
            fdt2ProjectRecord.Unlock();
        }

        private void AddTopologyRecordsIntoFdt2ProjectRecord(Fdt1InterfaceVersion.IProjectRecord projectRecord, Fdt2.IProjectRecord2 fdt2ProjectRecord, UserInformation userInformation)
        {
            UserInformation old;

            // The cancel check comes first in each pass, so a cancel stops before the next node
            // without counting progress for it.
            var topologyCount = projectRecord.TopologyTable.Count();
            for (int i = 0; i < topologyCount; i++)
            {
                if (_asyncResult.Canceled)
                {
                    break;
                }

                _progress++;
                int percentComplete = (_progress) * 100 / _totalProgress;
                InvokeProgressCallback(percentComplete);

                Fdt1InterfaceVersion.ITopologyRecord topologyRecord = projectRecord.TopologyTable[i];
                string nodeID = topologyRecord.NodeID;
                // The node is added by ID and then fetched back from the new table, where it is
                // locked for the writes.
                fdt2ProjectRecord.TopologyTable.Add(nodeID);

                byte[] fdt1EngineeringData = topologyRecord.LoadEngineeringData(nodeID);
                Fdt2.ITopologyRecord2 fdt2TopologyRecord = fdt2ProjectRecord.TopologyTable[nodeID];
                fdt2TopologyRecord.Lock(userInformation, out old);

                byte[] fdt3engineeringData = _engineeringDataConverter.ConvertTopologyNodeEngineeringData(fdt1EngineeringData);
                fdt2TopologyRecord.SaveEngineeringData(fdt3engineeringData);

                try
                {
                    // Custom Attributes Data
                    string customAttributes = topologyRecord.LoadCustomAttributes(nodeID);
                    fdt2TopologyRecord.SaveCustomAttributes(customAttributes);
                }
                catch (Exception)
                {
                }

                fdt2TopologyRecord.Unlock();
            }
        }

        /// <summary>
        /// For each DTM: adds it by ID, converts and saves its engineering data, copies the old
        /// instance data unchanged into one instance data record under Fdt1InstanceDataId, then
        /// copies custom attributes, ignoring failures.
        /// </summary>
        private void AddDtmRecordsIntoFdt2ProjectRecord(Fdt1InterfaceVersion.IProjectRecord projectRecord, Fdt2.IProjectRecord2 fdt2ProjectRecord, UserInformation userInformation)
        {
            UserInformation old;

            var dtmCount = projectRecord.DTMTable.Count();
            for (int i = 0; i < dtmCount; i++)
            {
                if (_asyncResult.Canceled)
                {
                    break;
                }

                _progress++;
                int percentComplete = (_progress) * 100 / _totalProgress;
                InvokeProgressCallback(percentComplete);

                Fdt1InterfaceVersion.IDTMRecord dtmRecord = projectRecord.DTMTable[i];
                string dtmID = dtmRecord.DTMID;
                fdt2ProjectRecord.DTMTable.Add(dtmID);

                byte[] fdt1EngineeringData = dtmRecord.LoadEngineeringData(dtmID);
                Fdt2.IDTMRecord2 fdt2DtmRecord = fdt2ProjectRecord.DTMTable[dtmID];
                fdt2DtmRecord.Lock(userInformation, out old);

                byte[] fdt3EngineeringData = _engineeringDataConverter.ConvertDtmEngineeringData(fdt1EngineeringData);
                fdt2DtmRecord.SaveEngineeringData(fdt3EngineeringData);

                byte[] fdt1InstanceData = dtmRecord.LoadDTMData(dtmID);
                // The instance data collection has its own lock, taken and released inside the DTM
                // record's lock.
                fdt2DtmRecord.InstanceData.Lock(userInformation, out old);
                fdt2DtmRecord.InstanceData.AddRecord(Fdt1InstanceDataId);
                Fdt2.IDTMInstanceDataRecord fdt2InstanceDataRecord = fdt2DtmRecord.InstanceData[Fdt1InstanceDataId];
                fdt2InstanceDataRecord.WriteData(fdt1InstanceData);
                fdt2DtmRecord.InstanceData.Unlock();

                try
                {
                    // Custom Attributes Data
                    string customAttributes = dtmRecord.LoadCustomAttributes(dtmID);
                    fdt2DtmRecord.SaveCustomAttributes(customAttributes);
                }
                catch (Exception)
                {
                }

                fdt2DtmRecord.Unlock();
            }
        }

        #endregion

        #region Private Class
        // convert 프로시저로 전달되는 매개변수를 저장하기 위한 내부 클래스 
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
        #endregion

        #region Private Members

        /// <summary>
        /// Fixed ID of the single instance data record that holds each DTM's old instance data.
        /// </summary>
        private const string Fdt1InstanceDataId = "51CEA9DB-B5F5-4BE0-9B38-87E728EF7D88";
        /// <summary>
        /// One converter shared by all records of a conversion.
        /// </summary>
        private readonly Data.IEngineeringDataConverter _engineeringDataConverter = new ComponentImplementation.Data.BackwardCompatibility.EngineeringDataConverter2To3();
        private Fdt1InterfaceVersion.IDBAdapter _fdt1DbAdapter;
        private Fdt2.IDBAdapter2 _fdt2DbAdapter;
        /// <summary>
        /// Replaced by each conversion and read by the cancel checks, the progress reports and
        /// SetComplete.
        /// </summary>
        private ConvertAsyncResult _asyncResult;
        private bool _isSuccess;
        /// <summary>
        /// Counts finished steps against _totalProgress; both are plain ints written by the
        /// converting thread.
        /// </summary>
        private int _progress;
        private int _totalProgress;
        /// <summary>
        /// Set to a fixed file in the user's Personal folder when a conversion starts; when empty
        /// or null, logging is skipped.
        /// </summary>
        private string _logFileName;

        #endregion
    }

}
