using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Runtime.Serialization;
using System.Xml;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime.Fdt2Runtime.Frame;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.Registration
{
    /// <summary>
    /// DtmManifestReader implements those functions that register a file type as a FDT2 DTM Manifest.
    /// </summary>
    internal class DtmManifestReader : BaseAspects, IDtmManifestReader, ITrace
    {
        private const string DtmUiManifestFolderName = "UserInterfaces";
        private readonly string _dtmManifestPath;
        private DtmManifest _dtmManifest;
        private IDtmInfoBuilder _dtmInfoBuilder;

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="baseAspects">Fdt base aspects.</param>
        /// <param name="path">Path to DTM manifest file name.</param>
        internal DtmManifestReader(BaseAspects baseAspects, string path)
            : base(baseAspects)
        {
            _dtmManifestPath = path;
        }

        /// <summary>
        /// Dispose all resources.
        /// </summary>
        public void Dispose()
        {
            // Dispose can safely be called more than once. Errors from the builder are logged and
            // swallowed so disposal never throws, and the field is cleared even when an error
            // occurs.
            if(null != _dtmInfoBuilder)
            {
                try
                {
                    _dtmInfoBuilder.Dispose();
                }
                catch (Exception exception)
                {
                    LogEvent(LogEventTypeEnum.exception, "Dispose IDtmInfoBuilder got exception", exception);
                }
                _dtmInfoBuilder = null;
            }
        }

        /// <summary>
        /// Get the DTM manifest.
        /// </summary>
        /// <returns>DTM manifest.</returns>
        public DtmManifest GetDtmManifest()
        {
            // Every public accessor calls ReadManifest first, so the file is parsed lazily on
            // first use and only once. A failed read leaves the field null, and the next call
            // tries again.
            ReadManifest();

            return _dtmManifest;
        }

        /// <summary>
        /// Get DTM info builder to pass to Offline Installer.
        /// </summary>
        /// <returns>DTM info builder.</returns>
        public IDtmInfoBuilder GetDtmInfoBuilder()
        {
            // Callers need ReadManifest before LoadDtmInfoProvider, because the loader reads
            // _dtmManifest without checking it for null.
            ReadManifest();
            LoadDtmInfoProvider();

            return _dtmInfoBuilder;
        }

        /// <summary>
        /// Get the supported communication types from the supporting DTM.
        /// </summary>
        public FdtList<TypeInfo> GetSupportedTypes()
        {
            ReadManifest();
            LoadDtmInfoProvider();

            // Called as a begin/end pair with no callback. End blocks until the result is ready,
            // which makes this call synchronous.
            IAsyncResult asyncResult = _dtmInfoBuilder.BeginGetSupportedTypes(null, null, null);
            return _dtmInfoBuilder.EndGetSupportedTypes(asyncResult);
        }

        /// <summary>
        /// Get device identity information.
        /// </summary>
        /// <param name="guid">Guid of the communication layer for the device to be identified.</param>
        /// <param name="busCategory">Bus category of the device to be identified.</param>
        /// <returns>FdtList of DeviceIdentInfo</returns>
        /// <remarks>
        /// If no unique device can be determined st_NuidOut shall contain the device NUID
        /// from the most similar
        /// device parameter set for this manufacturer.
        /// Alternatively the device can be identified by using the Protocol Identification 
        /// parameters contained in pa_DeviceIdentification.
        /// </remarks>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid guid, BusCategory busCategory)
        {
            ReadManifest();
            LoadDtmInfoProvider();

            return _dtmInfoBuilder.GetDeviceIdentInfo(guid, busCategory);
        }

        /// <summary>
        /// Get a fdt icon.
        /// </summary>
        /// <param name="id">Id string.</param>
        /// <returns>Requested icon.</returns>
        public Icon GetFdtIcon(string id)
        {
            ReadManifest();
            LoadDtmInfoProvider();

            return _dtmInfoBuilder.GetFdtIcon(id);
        }

        /// <summary>
        /// Gets an fdt bitmap.
        /// </summary>
        /// <param name="id">Id string.</param>
        /// <returns>Requested fdt bitmap.</returns>
        public Bitmap GetFdtBitmap(string id)
        {
            ReadManifest();
            LoadDtmInfoProvider();

            return _dtmInfoBuilder.GetFdtBitmap(id);
        }

        /// <summary>
        /// Reads the DTM UI manifest.
        /// </summary>
        /// <param name="fileName">Name of the file.</param>
        /// <returns>Throws exceptions if file does not exist or cannot be read or parsed.</returns>
        public DtmUiManifest ReadDtmUiManifest(string fileName)
        {
            try
            {
                string filePath = fileName;
                string dir = Path.GetDirectoryName(_dtmManifestPath);
                // A rooted name is used as given. A relative name is resolved against the folder
                // that holds the DTM manifest, not the working directory.
                if (!Path.IsPathRooted(filePath))
                {// filePath is file name only. Combine with path to DTM manifest directory.
                    filePath = Path.Combine(dir, fileName);
                }
                if (File.Exists(filePath))
                {// file exists where it say it does relative to dir.
                    // All done.
                }
                else
                {// Not found relative to dir.
                    // Look for alternate file relative to dir.
                    string name = Path.GetFileName(fileName);
                    // Get DTM manifest root name which must be stripped off to get the alternate directory.
                    string dtmManifestRootName = Path.GetFileName(_dtmManifestPath);
                    // Removes the fixed ".dtm.manifest" suffix, so a manifest named
                    // "Acme.dtm.manifest" gives the folder name "Acme". A manifest file name
                    // shorter than the suffix makes Substring throw, and the outer catch wraps
                    // that as a DtmRegistryException.
                    dtmManifestRootName = dtmManifestRootName.Substring(0, dtmManifestRootName.Length - ".dtm.manifest".Length);
                    filePath = Path.Combine(dir, Path.Combine(dtmManifestRootName, Path.Combine(DtmUiManifestFolderName, name)));
                    if (File.Exists(filePath))
                    {// The alternate file exists.
                        // All done.
                    }
                    else
                    {// No default found.
                        // Look for filename anywhere in directory or subdirectories.
                        DirectoryInfo directoryInfo = new DirectoryInfo(dir);
                        // Last resort: search the whole manifest directory tree by file name. Zero
                        // matches and several matches are both treated as not found, because
                        // picking one of several same-named files would be arbitrary.
                        FileInfo[] result = directoryInfo.GetFiles(name, SearchOption.AllDirectories);
                        if (1 != result.Length)
                        {// Not found or not exactly one file found.
                            string ms = string.Format(CultureInfo.InvariantCulture,
                                                                  RuntimeFrameResources.DtmRegistryExceptionUiManifestFileNotFound,
                                                                  filePath);
                            base.LogEvent(LogEventTypeEnum.fdtInfo, ms);
                            // This exception is caught by the outer catch below and wrapped again,
                            // so callers always receive the deserialize-failure message with this
                            // one as the inner exception.
                            throw new DtmRegistryException(ms);
                        }
                        {// Exactly one file found.
                            filePath = result[0].FullName;
                        }
                    }
                }

                using (XmlReader reader = XmlReader.Create(filePath))
                {
                    DataContractSerializer dataContractSerializer = new DataContractSerializer(typeof(DtmUiManifest));
                    DtmUiManifest obj = (DtmUiManifest)dataContractSerializer.ReadObject(reader);
                    return obj;
                }
            }
            catch (Exception exc)
            {
                // Two messages are built: the logged one includes the full exception text, while
                // the thrown one names only the file.
                string ms = string.Format(CultureInfo.InvariantCulture,
                                                      RuntimeFrameResources.DtmManifestReaderReadDtmUiManifestCouldNotDeserializeDtmUiManifestInFileBecause,
                                                      fileName, exc);
                string ems = string.Format(CultureInfo.InvariantCulture,
                                                      RuntimeFrameResources.DtmManifestReaderReadDtmUiManifestCouldNotDeserializeDtmUiManifestInFile,
                                                      fileName);
                LogEvent(LogEventTypeEnum.exception, ms);
                throw new DtmRegistryException(ems, exc);
            }
        }

        /// <summary>
        /// Is used for tracing. It distributes the trace messages. It uses the message in the default language (en-US) and ignores the data.
        /// </summary>
        /// <param name="eventType">Type of the message to trace.</param>
        /// <param name="classification">Contains TraceClassification, different categories can be concatenated by using +.</param>
        /// <param name="message">message to trace, including the requested data. The message is using the default language (en-US).</param>
        /// <param name="data">Additional data of the message; ignored.</param>
        void ITrace.TraceEvent(TraceEventType eventType, string classification, string message, params ISerializable[] data)
        {
            ((ITrace)this).TraceEvent(eventType, classification, message);
        }

        /// <summary>
        /// Is used for tracing. It distributes the trace messages. It uses the message in the default language (en-US).
        /// </summary>
        /// <param name="eventType">Type of the message to trace.</param>
        /// <param name="classification">Contains TraceClassification, different categories can be concatenated by using +.</param>
        /// <param name="message">message to trace, including the requested data. The message is using the default language (en-US).</param>
        void ITrace.TraceEvent(TraceEventType eventType, string classification, string message)
        {
            // None events are dropped and never reach the log.
            if (TraceEventType.None == eventType)
            {
                return;
            }

            LogEventTypeEnum logEventType = TraceCallback.ToLogEventType(eventType);
            LogEvent(logEventType, message);
        }

        /// <summary>
        /// Load DTM Info Provider.
        /// </summary>
        private void LoadDtmInfoProvider()
        {
            // The builder is created at most once per reader and is reused by every query method
            // until Dispose clears it.
            if (null != _dtmInfoBuilder)
            {// Already done!
                return;
            }

            string s = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmManifestReaderLoadDtmInfoProviderBegin, Path.GetFileName(_dtmManifestPath));
            LogEvent(LogEventTypeEnum.fdtInfo, s);
            try
            {
                IObjectLoader objectLoader = IocContainer.Resolve<IObjectLoader>();
                // ReadManifest already rejects a null reference, but this check stays in case the
                // manifest object is changed after it is read.
                if(null == _dtmManifest.DtmInfoBuilderRef)
                {
                    throw new DtmRegistryException("Lost DtmInfoBuilderRef in DTM Manifest.");
                }
                DynamicClassReference dtmInfoBuilderRef = _dtmManifest.DtmInfoBuilderRef;

                string localized = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmManifestReaderLoadDtmInfoProviderState,
                                                 dtmInfoBuilderRef.AssemblyInfo.Name, "DtmRootPath=" + (string.IsNullOrEmpty(_dtmManifest.DtmRootPath) ? "(null or empty)" : _dtmManifest.DtmRootPath) +
                                                  " AssemblyPath=" + (null == dtmInfoBuilderRef.AssemblyInfo.Path ? "(null)" : dtmInfoBuilderRef.AssemblyInfo.Path.ToString()),
                                                  dtmInfoBuilderRef.ClassName);
                LogEvent(LogEventTypeEnum.fdtInfo, localized);

                DtmObjectLoadingInfo dtmObjectLoadingInfo = new DtmObjectLoadingInfo
                                                                {
                                                                    DtmRootPath = _dtmManifest.DtmRootPath,
                                                                    DtmObjectRef = dtmInfoBuilderRef
                                                                };

                IDtmInfoBuilder dtmInfoBuilder = objectLoader.CreateDtmInfoBuilderProxy(dtmObjectLoadingInfo);
                // Init runs before the proxy is stored in the field. If Init throws, the proxy is
                // disposed, the field stays null, and a later call tries again.
                try
                {
                    dtmInfoBuilder.Init(dtmObjectLoadingInfo.DtmRootPath, _dtmManifest.DtmInitData, this);
                }
                catch
                {
                    dtmInfoBuilder.Dispose();
                    throw;
                }
                _dtmInfoBuilder = dtmInfoBuilder;
            }
            catch (Exception e)
            {
                s = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmManifestReaderLoadDtmInfoProviderFailure, Path.GetFileName(_dtmManifestPath));
                LogEvent(LogEventTypeEnum.fdtInfo, s);
                LogEvent(LogEventTypeEnum.exception, e.Message);

                throw new DtmRegistryException(s, e);
            }
        }

        /// <summary>
        /// Read and deserialize the DTM Manifest file if not already done.
        /// </summary>
        private void ReadManifest()
        {
            // The manifest is cached after the first successful read. Changes to the file after
            // that point are not picked up by this reader.
            if(null != _dtmManifest)
            {// Already done.
                return;
            }
            try
            {
                using(XmlReader reader = XmlReader.Create(_dtmManifestPath))
                {
                    DataContractSerializer dataContractSerializer = new DataContractSerializer(typeof(DtmManifest));
                    _dtmManifest = (DtmManifest)dataContractSerializer.ReadObject(reader);
                    // The builder reference is mandatory. A manifest without it is rejected here,
                    // so later loads can rely on it being present.
                    if (null == _dtmManifest.DtmInfoBuilderRef)
                    {
                        throw new DtmRegistryException("Lost DtmInfoBuilderRef in DTM Manifest.");
                    }
                }
            }
            catch (Exception exc)
            {
                string s = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmManifestReaderReadManifestCouldNotDeserializeDtmManifestInFileBecause, _dtmManifestPath, exc);
                string sm = string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.DtmManifestReaderReadManifestCouldNotDeserializeDtmManifestInFile, _dtmManifestPath);
                LogEvent(LogEventTypeEnum.exception, s);
                throw new DtmRegistryException(sm, exc);
            }
        }
    }
}
