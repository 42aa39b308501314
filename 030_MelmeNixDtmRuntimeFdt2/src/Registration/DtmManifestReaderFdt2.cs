/*
 * Reads one DTM manifest file and answers queries about the DTM it describes. The manifest XML is
 * deserialized with DataContractSerializer on first use and cached. Most queries then create an
 * info builder proxy through the IObjectLoader resolved from the IoC container, once and cached.
 * FoundDtmCreated is raised before the builder's Init, so handlers can supply init data. The
 * instance is also passed to Init as the builder's ITrace sink, where events are filtered by a
 * flag mask. ReadDtmUiManifest works on its own: it locates a UI manifest file near the .dtm file
 * and deserializes it.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.Xml;
using Fdt;
using Fdt.AppDomainExtension;
using Fdt.ClrExtension;
using Fdt.ClrExtension.Interfaces;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Frame;
using Fdt.InteractionManager;
using MelmeNix.Runtime;
using MelmeNix.DtmRuntime.Fdt2.Frame;
using MelmeNix.DtmRuntime.Fdt2.Registration;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.DtmRuntime.Interfaces;
using ElveLin.Interfaces.Fdt2;
namespace MelmeNix.DtmRuntime.Fdt2.Registration
{
    internal class DtmManifestReaderFdt2 : BaseAspectsFdt2, IDisposable, ITrace, IDtmManifestReaderFdt2
    {
        private readonly String _dtmManifestFileName;
        private readonly TraceEventType _traceLevel;

        private DtmManifest _dtmManifest;
        private IDtmInfoBuilder? _dtmInfoBuilder;
        private DTMCatalogFoundDtmCreatedEventHandler? _foundDtmCreated;

        internal DtmManifestReaderFdt2(IBaseAspects provider, String dtmManifestFileName)
            : base(provider)
        {
            // Setup Logging & Tracing
            _dtmManifestFileName = dtmManifestFileName;
            // The four flags are combined and passed to GetFdt2TraceLevel with Settings. The
            // result is the mask that _traceEvent tests with a bitwise AND.
            _traceLevel = InternalFactoryFdt2.GetFdt2TraceLevel(Settings, TraceEventType.Critical | TraceEventType.Error | TraceEventType.Warning | TraceEventType.Information);

            return;
        }

        #region IDisposable Members
        /// <summary>
        /// Any exception, from the cast or from Dispose itself, is logged and swallowed. The field
        /// is then cleared, so a later query builds a new proxy.
        /// </summary>
        public void Dispose()
        {
            // The implementation of the DtmInfoBuilderProxy, in case of .Net AppDomain Remoting, does not implement the IDisposable interface !!
            if (_dtmInfoBuilder != null)
            {
                try
                {
                    ((IDisposable)_dtmInfoBuilder).Dispose();
                }
                catch (Exception eAny)
                {
                    LogEvent(LogEventTypeEnum.Error, DtmRuntimeFdt2Resources.DtmManifestReaderFdt2DisposeException, eAny);
                }
                _dtmInfoBuilder = null;
            }
        }
        #endregion IDisposable Members

        #region IDtmManifestReaderFDT2 Member

        /// <summary>
        /// Explicit accessors over the private delegate field. The event is raised only when a
        /// builder is first created, so handlers must be added before the first query that loads
        /// it.
        /// </summary>
        public event DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated
        {
            add { _foundDtmCreated += value; }
            remove { _foundDtmCreated -= value; }
        }

        /// <summary>
        /// Only reads the manifest and never creates the builder, so no FoundDtmCreated is raised
        /// here.
        /// </summary>
        public DtmManifest GetDtmManifest()
        {
            _readManifest();
            return _dtmManifest;
        }

        public IDtmInfoBuilder GetDtmInfoBuilder()
        {
            _readManifest();
            _loadDtmInfoProvider();
            return _dtmInfoBuilder;
        }

        public FdtList<TypeInfo> GetSupportedTypes()
        {
            _readManifest();
            _loadDtmInfoProvider();
            IDtmInformation dtmInformation = _dtmInfoBuilder;
            // The Begin call gets a null callback, progress and context, and End is called at
            // once. This turns the async pair into a blocking call on the current thread.
            return dtmInformation.EndGetSupportedTypes(dtmInformation.BeginGetSupportedTypes(null, null, null));
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid protocolId, BusCategory busCategory)
        {
            _readManifest();
            _loadDtmInfoProvider();
            return _dtmInfoBuilder.GetDeviceIdentInfo(protocolId, busCategory);
        }

        public Icon GetFdtIcon(String uri)
        {
            _readManifest();
            _loadDtmInfoProvider();
            return _dtmInfoBuilder.GetFdtIcon(uri);
        }

        public Bitmap GetFdtBitmap(String uri)
        {
            _readManifest();
            _loadDtmInfoProvider();
            return _dtmInfoBuilder.GetFdtBitmap(uri);
        }

        public DtmUiManifest ReadDtmUiManifest(String uri)
        {
            try
            {
                String fileName = uri;
                String discoverFolder = Path.GetDirectoryName(_dtmManifestFileName);


                if (!Path.IsPathRooted(fileName))
                {
                    fileName = Path.Combine(discoverFolder, uri);
                }


                if (!File.Exists(fileName))
                {
                    string shortName = Path.GetFileName(uri);
                    string dtmManifestFileName = Path.GetFileName(_dtmManifestFileName);//.dtm

                    // Removes the last four characters of the file name; "Dev.dtm" becomes "Dev".
                    string subfolder = dtmManifestFileName.Substring(0, dtmManifestFileName.Length - ".dtm".Length);//Delete extension .dtm
                    //Try -uiManifest- subfolder
                    fileName = Path.Combine(discoverFolder, Path.Combine(subfolder, Path.Combine("uiManifest", shortName)));

                    if (!File.Exists(fileName))
                    {
                        //Finally have to search all files names

                        DirectoryInfo rootFolder = new DirectoryInfo(discoverFolder);
                        FileInfo[] manifests = rootFolder.GetFiles(shortName, SearchOption.AllDirectories);

                        // Zero matches and several matches both fail. The message names the
                        // uiManifest candidate path, not the uri.
                        if (manifests.Length != 1)
                        {
                            string message1 = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmRegistryExceptionUiManifestFileNotFound, fileName);
                            LogEvent(LogEventTypeEnum.Warning, message1);
                            throw new DtmRegistryException(message1);
                        }
                        else
                            fileName = manifests[0].FullName;

                    }
                }

                using (XmlReader reader = XmlReader.Create(fileName))
                {
                    DataContractSerializer serializer = new DataContractSerializer(typeof(DtmUiManifest));

                    return (DtmUiManifest)serializer.ReadObject(reader);
                }
            }
            catch (Exception eAny)
            {
                // This catch also wraps the DtmRegistryException thrown above. The logged text
                // includes the full inner exception; the thrown one carries the shorter message
                // with the cause as inner exception.
                String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderReadDtmUiManifestCouldNotDeserializeDtmUiManifestInFileBecause, uri, eAny);
                String message2 = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderReadDtmUiManifestCouldNotDeserializeDtmUiManifestInFile, uri);
                LogEvent(LogEventTypeEnum.Error, message);
                throw new DtmRegistryException(message2, eAny);
            }
        }

        #endregion IDtmManifestReaderFDT2 Member

        #region ITrace Member

        /// <summary>
        /// Reached through the builder, because Init receives this instance as its ITrace.
        /// </summary>
        void ITrace.TraceEvent(TraceEventType eventType, String classificationUri, String message, ISerializable[] serializableData)
        {
            _traceEvent(eventType, classificationUri, message, serializableData);
        }

        void ITrace.TraceEvent(TraceEventType eventType, String classificationUri, String message)
        {
            _traceEvent(eventType, classificationUri, message, new ISerializable[] { });
        }

        #endregion ITrace Member

        /// <summary>
        /// Needs _readManifest to have run first, since it reads _dtmManifest without a null check.
        /// Every caller in this class calls _readManifest just before it. Returns at once once a
        /// builder exists.
        /// </summary>
        private void _loadDtmInfoProvider()
        {
            if (_dtmInfoBuilder != null)
            {
                return;
            }

            String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderLoadDtmInfoProviderBegin, Path.GetFileName(_dtmManifestFileName));
            LogEvent(LogEventTypeEnum.Debug, message);

            try
            {
                // The manifest can be cached even though this reference is null (see
                // _readManifest). This check then reports it again on each later load attempt.
                if (_dtmManifest.DtmInfoBuilderRef == null)
                {
                    throw new DtmRegistryException("DTM manifest does not define any class tha can extract DTM static information - DTM info builder reference is missing!");
                }

                DynamicClassReference dtmObjectRef = _dtmManifest.DtmInfoBuilderRef;

                // Provider Reference
                string AssemblyNameString = "<Empty>";
                AssemblyNameString += "|Folder=";
                AssemblyNameString += string.IsNullOrEmpty(_dtmManifest.DtmRootPath) ? "<Empty>" : _dtmManifest.DtmRootPath;
                AssemblyNameString += "|AssemblyName=";
                AssemblyNameString += dtmObjectRef.AssemblyInfo.Path == null ? "<Empty>" : dtmObjectRef.AssemblyInfo.Path.ToString();

                message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderLoadDtmInfoProviderState, dtmObjectRef.AssemblyInfo.Name, AssemblyNameString, dtmObjectRef.ClassName);
                LogEvent(LogEventTypeEnum.Debug, message);

                DtmObjectLoadingInfo dtmInfoBuilderInfo = new DtmObjectLoadingInfo()
                {
                    DtmRootPath = _dtmManifest.DtmRootPath,
                    DtmObjectRef = dtmObjectRef
                };

                // If Init throws, the catch clears _dtmInfoBuilder, so later calls try loading
                // again.
                _dtmInfoBuilder = IocContainer.Resolve<IObjectLoader>(true).CreateDtmInfoBuilderProxy(dtmInfoBuilderInfo);
                // Notify non-FDT 1.2 way of storing the data:
                FoundFdt2DtmCreatedEventArgs fdt2EventArgs = new FoundFdt2DtmCreatedEventArgs(_dtmManifest, _dtmInfoBuilder);
                // Handlers may fill fdt2EventArgs.DtmInitData, and Init reads it on the next line,
                // so the event must be raised first.
                _foundDtmCreated?.Invoke(this, fdt2EventArgs);

                _dtmInfoBuilder.Init(dtmInfoBuilderInfo.DtmRootPath, fdt2EventArgs.DtmInitData, this);
            }
            catch (Exception eAny)
            {
                message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderLoadDtmInfoProviderFailure, Path.GetFileName(_dtmManifestFileName));
                LogEvent(LogEventTypeEnum.Debug, message);

                LogEvent(LogEventTypeEnum.Error, eAny.Message);
                // The manifest stays cached, so a retry repeats only the builder load.
                _dtmInfoBuilder = null;

                throw new DtmRegistryException(message, eAny);
            }
        }

        /// <summary>
        /// Returns early once _dtmManifest is set. The field is assigned before the
        /// DtmInfoBuilderRef check, so after that check throws, later calls return the stored
        /// manifest without rereading the file.
        /// </summary>
        private void _readManifest()
        {
            if (_dtmManifest != null)
            {
                return;
            }

            try
            {
                using (XmlReader reader = XmlReader.Create(_dtmManifestFileName))
                {
                    DataContractSerializer serializer = new DataContractSerializer(typeof(DtmManifest));
                    _dtmManifest = (DtmManifest)serializer.ReadObject(reader);

                    if (_dtmManifest.DtmInfoBuilderRef == null)
                    {
                        throw new DtmRegistryException("DTM manifest does not define any class tha can extract DTM static information - DTM info provider reference is missing!");
                    }
                }
            }
            catch (Exception eAny)
            {
                String message = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderReadManifestCouldNotDeserializeDtmManifestInFileBecause, _dtmManifestFileName, eAny);
                String message2 = String.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt2Resources.DtmManifestReaderReadManifestCouldNotDeserializeDtmManifestInFile, _dtmManifestFileName);
                LogEvent(LogEventTypeEnum.Error, message);
                throw new DtmRegistryException(message2, eAny);
            }
        }

        /// <summary>
        /// Example: with a mask of Error|Warning, an Information event gives 0 and is dropped. The
        /// serializable data is copied into an object array, and null stays null.
        /// </summary>
        private void _traceEvent(TraceEventType eventType, String classificationUri, String message, ISerializable[] serializableData)
        {
            if ((eventType & _traceLevel) == 0)
            {
                return;
            }

            LogEvent logEvent = new LogEvent()
            {
                Type = TraceCallback.ToLogEventType(eventType),
                Classification = classificationUri,
                Source = Path.GetFileName(_dtmManifestFileName),
                Message = message,
                Data = serializableData != null ? serializableData.OfType<object>().ToArray() : null
            };
            LogEvent(logEvent);

            return;
        }
    }
}
