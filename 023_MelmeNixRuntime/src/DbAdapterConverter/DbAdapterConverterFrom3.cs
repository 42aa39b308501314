using System;
using System.IO;
using System.Text;
using Fdt;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Data;
using MelmeNix.Runtime.Exceptions.ProjectDatabase;

namespace MelmeNix.Runtime.DbAdapterConverter
{
    /// <summary>
    /// One possible implementation of IDbAdapterConverter which can convert FDT 3 project database to FDT 2 project database.
    /// </summary>
    internal class DbAdapterConverterFrom3 : IDbAdapterConverter
    {
        /// <summary>
        /// Converts a project database read through one IDBAdapter2 into a new project written
        /// through another, copying drivers, topology and project data.
        /// </summary>
        private readonly IEngineeringDataConverter _engineeringDataConverter = RuntimeFactory.CreateEngineeringDataConverterFrom3();
        private readonly IDtmInstanceDataConverter _dtmInstanceDataConverter = RuntimeFactory.CreateDtmInstanceDataConverterFrom3();
        
        private const string Fdt1InstanceDataId = "51CEA9DB-B5F5-4BE0-9B38-87E728EF7D88";

        private IDBAdapter2 _fdt2DbAdapterSrc;
        private IDBAdapter2 _fdt2DbAdapter;

        private ConvertAsyncResult _asyncResult;

        private bool _isSuccess;
        private int _progress;
        private int _totalProgress;
        private string _logFileName;

        /// <summary>
        /// Initialize the instance of IDbAdapterConverter we have cretaed.
        /// </summary>
        /// <param name="databaseAdapter2"></param>
        /// <param name="databaseAdapter"></param>
        void IDbAdapterConverter.Initialize(IDBAdapter2 databaseAdapter2, object databaseAdapter)
        {
            // The source adapter arrives untyped and must implement IDBAdapter2; databaseAdapter2
            // is the target adapter.
            _fdt2DbAdapterSrc = databaseAdapter as IDBAdapter2;
            if (_fdt2DbAdapterSrc == null)
            {
                throw new ArgumentException(string.Format("{0} should implement the interface {1}", "databaseAdapter", "IDBAdapter2"));
            }
            _fdt2DbAdapter = databaseAdapter2;
        }

        /// <summary>
        /// Async convert FDT 3 project database to FDT 2 project.
        /// </summary>
        /// <param name="fdt1ProjectFile">File path of existing FDT 1 project database.</param>
        /// <param name="fdt2ProjectFile">File path of FDT 2 project database which will be created.</param>
        /// <param name="fdt2ProjectName">Name of FDT 2 project.</param>
        /// <param name="progress">Callback to receive progress of converting.</param>
        /// <param name="callback"></param>
        /// <param name="asyncState"></param>
        /// <returns></returns>
        IAsyncResult IDbAdapterConverter.BeginConvert(string fdt1ProjectFile, string fdt2ProjectFile, 
            string fdt2ProjectName, ProgressCallback progress,
            AsyncCallback callback, object asyncState)
        {
            // Create a new IAsyncResult object
            _asyncResult = new ConvertAsyncResult(asyncState, progress, callback);

            // A background thread does not keep the process alive, so a conversion still running
            // at exit is abandoned.
            System.Threading.Thread convert = new System.Threading.Thread(Convert);
            convert.Name = "Convert Project Database Thread";
            convert.IsBackground = true;
            // Copies the caller's UI culture so that localized text produced during conversion
            // matches the caller.
            convert.CurrentUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

            ConvertParameterHelper convertParameterHelper = new ConvertParameterHelper(fdt1ProjectFile, fdt2ProjectFile, fdt2ProjectName);

            convert.Start(convertParameterHelper);

            return _asyncResult;
        }

        /// <summary>
        /// Cancel converting the FDT 3 project database to FDT 2 project database.
        /// </summary>
        /// <param name="asyncResult">The IAsyncResult object return by BeginConvert method.</param>
        void IDbAdapterConverter.CancelConvert(IAsyncResult asyncResult)
        {
            // Cancel only sets a flag; the worker checks it between records, so the record in
            // progress is still finished.
            lock (asyncResult)
            {
                ConvertAsyncResult result = (ConvertAsyncResult)asyncResult;
                result.Canceled = true;
            }
        }

        /// <summary>
        /// Wait for the end of the async convert of FDT 3 project database to FDT 2 project.
        /// </summary>
        /// <param name="asyncResult">The IAsyncResult object return by BeginConvert method.</param>
        bool IDbAdapterConverter.EndConvert(IAsyncResult asyncResult)
        {
            if (asyncResult == null)
            {
                throw new ArgumentNullException("asyncResult");
            }

            // Blocks until SetComplete signals, with no timeout.
            asyncResult.AsyncWaitHandle.WaitOne();
            var result = ((ConvertAsyncResult)asyncResult);

            return result.Success;
        }

        /// <summary>
        /// Convert FDT 3 project database into FDT 2 project.
        /// </summary>
        /// <param name="projectRecord">The FDT 3 project which will be converted.</param>
        /// <param name="fdt2ProjectName">Name of FDT 2 project.</param>
        /// <param name="progressCallback">Callback to receive progress of converting.</param>
        /// <param name="asyncCallback"></param>
        /// <param name="asyncState"></param>
        /// <returns>The FDT 2 project after cionverting.</returns>
        IProjectRecord2 IDbAdapterConverter.Convert(object projectRecord, string fdt2ProjectName, 
            ProgressCallback progressCallback, AsyncCallback asyncCallback, object asyncState)
        {
            IProjectRecord2 fdt2ProjectRecord = null;

            IProjectRecord2 projectRecordSrc = projectRecord as IProjectRecord2;
            if (projectRecordSrc == null)
            {
                throw new ArgumentException(string.Format("{0} should implement the interface {1}", "projectRecord", "IProjectRecord2"));
            }

            _logFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "FdtCONTAINER3 Conversion Log.txt");

            var log = string.Format("Conversion Started {0} {1}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString());
            // Replaces any earlier async result, so a conversion running through BeginConvert at
            // the same time would lose its progress and cancel target.
            _asyncResult = new ConvertAsyncResult(asyncState, progressCallback, asyncCallback) { Canceled = false };

            WriteToLogFile(log);
            try
            {
                UserInformation userInformation = new UserInformation();

                _progress = 0;
                InvokeProgressCallback(_progress);

                // One step per driver record, one per topology record and two more; for example 3
                // drivers and 2 nodes give 7 steps.
                _totalProgress = projectRecordSrc.DTMTable.Count() + projectRecordSrc.TopologyTable.Count() + 2;
                
                // Create FDT2 project database
                fdt2ProjectRecord = _fdt2DbAdapter.CreateNewProjectRecord(fdt2ProjectName, userInformation);
                AddDtmRecordsIntoFdt2ProjectRecord(projectRecordSrc, fdt2ProjectRecord, userInformation);
                AddTopologyRecordsIntoFdt2ProjectRecord(projectRecordSrc, fdt2ProjectRecord, userInformation);

                // Save project data.
                _progress++;
                // Integer percentage; with 7 steps, the save step after 5 records reports 6*100/7
                // = 85.
                int percentage = _progress * 100 / _totalProgress;
                InvokeProgressCallback(percentage);
                SaveDataIntoFdt2ProjectRecord(projectRecordSrc, fdt2ProjectRecord, userInformation);

                _isSuccess = true;
                // The unused extra step stops progress short of the total, so 100 is reported
                // separately.
                if(_progress != _totalProgress)
                {
                    InvokeProgressCallback(100);
                }
            }
            catch (Exception executeException)
            {
                // Any failure is written to the log file, not thrown, and the caller receives a
                // partly filled project or null.
                _isSuccess = false;
                LogException(executeException);
            }

            log = string.Format("Conversion Ended {0} {1}\nSuccess = {2}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString(), _isSuccess);
            WriteToLogFile(log);
            
            // Completion is signalled and the callback invoked even after failure.
            SetComplete();
            return fdt2ProjectRecord;
        }

        /// <summary>
        /// Convert FDT 3 project database to FDT 2 project.
        /// </summary>
        /// <param name="convertParameterHelper"></param>
        private void Convert(object convertParameterHelper)
        {
            _logFileName = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "FdtCONTAINER3 Conversion Log.txt");

            var log = string.Format("Conversion Started {0} {1}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString());
            WriteToLogFile(log);
            try
            {
                ConvertParameterHelper parameterHelper = (ConvertParameterHelper)convertParameterHelper;
                _isSuccess = false;
                string fdt2ProjectName = parameterHelper.Fdt2ProjectName;

                UserInformation userInformation = new UserInformation();
                
                _progress = 0;
                InvokeProgressCallback(_progress);

                UserInformation[] users; 
                // The source project is read by name from the source adapter; the file paths in
                // the parameters are not used.
                using (var projectRecordSrc = _fdt2DbAdapterSrc.GetProjectRecord(fdt2ProjectName, userInformation, DataAccessModeEnum.read, out users))
                {
                    _totalProgress = projectRecordSrc.DTMTable.Count() + projectRecordSrc.TopologyTable.Count() + 2;

                    using (IProjectRecord2 fdt2ProjectRecord = _fdt2DbAdapter.CreateNewProjectRecord(fdt2ProjectName, userInformation))
                    {
                        AddDtmRecordsIntoFdt2ProjectRecord(projectRecordSrc, fdt2ProjectRecord, userInformation);

                        // Each later stage checks the flag again, so a cancel skips every
                        // remaining stage.
                        if (!_asyncResult.Canceled)
                        {
                            AddTopologyRecordsIntoFdt2ProjectRecord(projectRecordSrc, fdt2ProjectRecord, userInformation);
                        }
                        if (!_asyncResult.Canceled)
                        {
                            _progress++;
                            int percentage = _progress*100/_totalProgress;
                            InvokeProgressCallback(percentage);
                            SaveDataIntoFdt2ProjectRecord(projectRecordSrc, fdt2ProjectRecord, userInformation);
                        }

                        // A cancelled run never sets success, so _isSuccess stays false.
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
            catch (Exception executeException)
            {
                _isSuccess = false;
                LogException(executeException);
            }

            log = string.Format("Conversion Ended {0} {1}\nSuccess = {2}", DateTime.Now.ToShortDateString(), DateTime.Now.ToLongTimeString(), _isSuccess);
            WriteToLogFile(log);
            SetComplete();
        }

        /// <summary>
        /// Write exception detials into log file.
        /// </summary>
        /// <param name="exception">The exception which has been thrown.</param>
        private void LogException(Exception exception)
        {
            StringBuilder log = new StringBuilder();

            log.AppendLine("An exception occured.");

            // Goes through the whole inner-exception chain, outermost first.
            for (Exception exp = exception; exp != null; exp = exp.InnerException)
            {
                log.AppendLine(exp.Message);
                log.AppendLine(exp.StackTrace);
                log.AppendLine();
            }
            log.AppendLine();

            WriteToLogFile(log.ToString());
        }

        /// <summary>
        /// Write log file.
        /// </summary>
        /// <param name="log">The text which will be writen into log file.</param>
        private void WriteToLogFile(string log)
        {
            if (string.IsNullOrEmpty(_logFileName))
            {
                return;
            }
            try
            {
                StreamWriter log1;
                // Opens in append mode, so every conversion adds to one log file in the user's
                // documents folder.
                log1 = new StreamWriter(_logFileName, true);
                log1.WriteLine(log);
                log1.Close();
            }
            catch (Exception)
            {
                // Logging failures are swallowed so that they cannot stop the conversion.
                ;
            }
        }

        /// <summary>
        /// Set convert is complete.
        /// </summary>
        private void SetComplete()
        {
            // Success is set before the handle is signalled, so a waiter in EndConvert reads the
            // final result.
            _asyncResult.IsCompleted = true;
            // Set the result whether is success.
            _asyncResult.Success = _isSuccess;
            
            // Signal waiting threads
            var waitHandle = (System.Threading.EventWaitHandle)_asyncResult.AsyncWaitHandle;
            if (waitHandle != null)
            {
                waitHandle.Set();
            }

            // Invoke user callback.
            InvokeAsyncCallback();
        }

        /// <summary>
        /// Invoke the user async callback function.
        /// </summary>
        private void InvokeAsyncCallback()
        {
            if (_asyncResult.AsyncCallback != null)
            {
                _asyncResult.AsyncCallback(_asyncResult);
            }
        }

        private void InvokeProgressCallback(int percentComplete)
        {
            if (_asyncResult.Progress != null)
            {
                _asyncResult.Progress(new Fdt.ProgressInfo(percentComplete), null);
            }
        }

        /// <summary>
        /// Save data into FDT2 project.
        /// </summary>
        /// <param name="projectRecordSrc">The FDT 3 project.</param>
        /// <param name="fdt2ProjectRecord">The FDT 2 project which has been converted from FDT 3 project.</param>
        /// <param name="userInformation"></param>
        private void SaveDataIntoFdt2ProjectRecord(IProjectRecord2 projectRecordSrc, IProjectRecord2 fdt2ProjectRecord, UserInformation userInformation)
        {
            // Write project engineering data to FDT2 project database
            UserInformation owner;
            // A failure inside this method leaves the target record locked.
            fdt2ProjectRecord.Lock(userInformation, out owner);

            try
            {
                // Copy custom attributes
                string customAttributes = projectRecordSrc.LoadCustomAttributes();
                fdt2ProjectRecord.SaveCustomAttributes(customAttributes);
            }
            catch (Exception)
            {
                // ignore the exceptions as the record class might not supports the method due to the version.
            }

            byte[] projectEngineeringData = projectRecordSrc.LoadEngineeringData();
            byte[] fdt2ProjectEngineeringData = this._engineeringDataConverter.ConvertProjectEngineeringData(projectEngineeringData);
            fdt2ProjectRecord.SaveEngineeringData(fdt2ProjectEngineeringData);

            fdt2ProjectRecord.Unlock();
        }

        /// <summary>
        /// Add topology records into FDT2 project database.
        /// </summary>
        /// <param name="projectRecordSrc">The FDT3 project.</param>
        /// <param name="fdt2ProjectRecord">The FDT2 project which has been converted from FDT3 project.</param>
        /// <param name="userInformation"></param>
        private void AddTopologyRecordsIntoFdt2ProjectRecord(IProjectRecord2 projectRecordSrc, IProjectRecord2 fdt2ProjectRecord, UserInformation userInformation)
        {
            int topCountSrc = projectRecordSrc.TopologyTable.Count();
            for (int i = 0; i < topCountSrc; i++)
            {
                // A cancel stops the loop before the next record; records already copied stay in
                // the target.
                if (_asyncResult.Canceled)
                {
                    break;
                }
                _progress++;
                int percentage = _progress*100/_totalProgress;
                InvokeProgressCallback(percentage);

                ITopologyRecord2 topologySrc = projectRecordSrc.TopologyTable[i];
                string nodeId = topologySrc.NodeID;

                // Create a new topology record.
                fdt2ProjectRecord.TopologyTable.Add(nodeId);

                byte[] engineeringData = topologySrc.LoadEngineeringData();
                ITopologyRecord2 fdt2TopologyRecord = fdt2ProjectRecord.TopologyTable[nodeId];

                UserInformation owner;
                fdt2TopologyRecord.Lock(userInformation, out owner);

                byte[] fdt2EngineeringData = this._engineeringDataConverter.ConvertTopologyNodeEngineeringData(engineeringData);
                fdt2TopologyRecord.SaveEngineeringData(fdt2EngineeringData);

                try
                {
                    // Copy custom attributes
                    string customAttributes = topologySrc.LoadCustomAttributes();
                    fdt2TopologyRecord.SaveCustomAttributes(customAttributes);
                }
                catch (Exception)
                {
                    // ignore the exceptions as the record class might not supports the method due to the version.
                }
				
                fdt2TopologyRecord.Unlock();
            }
        }

        /// <summary>
        /// Add DTM records into FDT2 project database.
        /// </summary>
        /// <param name="projectRecordSrc">The FDT 3 project.</param>
        /// <param name="fdt2ProjectRecord">The FDT 2 project which has been converted from FDT 3 project.</param>
        /// <param name="userInformation"></param>
        private void AddDtmRecordsIntoFdt2ProjectRecord(IProjectRecord2 projectRecordSrc, IProjectRecord2 fdt2ProjectRecord, UserInformation userInformation)
        {
            int dtmCountSrc = projectRecordSrc.DTMTable.Count();

            for (int i = 0; i < dtmCountSrc; i++)
            {
                if (_asyncResult.Canceled)
                {
                    break;
                }
                _progress ++;
                int percentage = _progress*100/_totalProgress;
                InvokeProgressCallback(percentage);

                IDTMRecord2 dtmSrc = projectRecordSrc.DTMTable[i];
                string dtmId = dtmSrc.DTMID;

                // Create a new Dtm record.
                fdt2ProjectRecord.DTMTable.Add(dtmId);

                byte[] engineeringData = dtmSrc.LoadEngineeringData();
                IDTMRecord2 fdt2DtmRecord = fdt2ProjectRecord.DTMTable[dtmId];

                UserInformation owner;
                fdt2DtmRecord.Lock(userInformation, out owner);

                byte[] fdt2EngineeringData = this._engineeringDataConverter.ConvertDtmEngineeringData(engineeringData);
                fdt2DtmRecord.SaveEngineeringData(fdt2EngineeringData);

                IDTMInstanceData instanceDataSrc = dtmSrc.InstanceData;
                fdt2DtmRecord.InstanceData.Lock(userInformation, out owner);

                int instanceCountSrc = instanceDataSrc.Count();

                for (int j = 0; j < instanceCountSrc; j++)
                {
                    IDTMInstanceDataRecord recordSrc = instanceDataSrc[j];

                    IDTMInstanceDataRecord recordFdt2 = fdt2DtmRecord.InstanceData.AddRecord(recordSrc.Key);

                    byte[] fdt2Data = recordSrc.ReadData();
                    // Only the record with this fixed key goes through the FDT1 converter; every
                    // other record is copied byte for byte.
                    if (recordSrc.Key == Fdt1InstanceDataId)
                    {
                        fdt2Data = _dtmInstanceDataConverter.ConvertFdt1DtmInstanceData(fdt2Data);
                    }

                    recordFdt2.Descriptor = recordSrc.Descriptor;
                    recordFdt2.WriteData(fdt2Data);
                }

                // The format ID is copied after all records are added, while the instance data is
                // still locked.
                fdt2DtmRecord.InstanceData.FormatId = dtmSrc.InstanceData.FormatId;

                fdt2DtmRecord.InstanceData.Unlock();

                try
                {
                    // Copy custom attributes
                    string customAttributes = dtmSrc.LoadCustomAttributes();
                    fdt2DtmRecord.SaveCustomAttributes(customAttributes);
                }
                catch (Exception)
                {
                    // ignore the exceptions as the record class might not supports the method due to the version.
                }

                fdt2DtmRecord.Unlock();
            }
        }

        /// <summary>
        /// Carries the three arguments into the thread start method, which takes one object.
        /// </summary>
        private sealed class ConvertParameterHelper
        {
            public ConvertParameterHelper(string fdt1ProjectFile, string fdt2ProjectFile, string fdt2ProjectName)
            {
                this.Fdt1ProjectFile = fdt1ProjectFile;
                this.Fdt2ProjectFile = fdt2ProjectFile;
                this.Fdt2ProjectName = fdt2ProjectName;
            }

            public string Fdt1ProjectFile
            {
                get; 
                private set;
            }

            public string Fdt2ProjectFile
            {
                get; 
                private set;
            }

            public string Fdt2ProjectName
            {
                get; 
                private set;
            }
        }
    }
}
