/*
 * Reads one DTM manifest file and lazily creates the info-builder proxy that the manifest names,
 * then answers catalog queries through that proxy: supported types, device identification, icons
 * and bitmaps. Each query first calls LoadDtmManifest and then LoadDtmInfoBuilder, in that order,
 * because the builder reference is read from the deserialized manifest. Both results are cached in
 * fields for the reader's lifetime. The reader passes itself to the builder's Init as the trace
 * sink, so the builder's trace calls come back through ITrace and are filtered against a
 * settings-derived mask before they are logged. Dispose releases the builder.
 */
using System;
using System.Linq;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Frame;
using System.Runtime.Serialization;
using Fdt.ClrExtension;
using System.IO;
using System.Xml;
using System.Globalization;
using MelmeNix.DtmRuntime.Registration;
using MelmeNix.DtmRuntime.Fdt3.Resources;

namespace MelmeNix.DtmRuntime.Fdt3.Registration 
{
    class DtmManifestReaderFdt3 : BaseAspectsFdt3, IDisposable, Fdt.Frame.ITrace, IDtmManifestReaderFdt3 
    {
        readonly string dtmFile;
        /// <summary>
        /// Relative form of the manifest path, used only as text in log messages and as the Source
        /// of traced events.
        /// </summary>
        private readonly string dtmFileRelative = null;
        /// <summary>
        /// Folder that holds the manifest file; it is exposed as DtmRootPath, handed to the builder
        /// as its root path and used as the base for locating the GUI folder.
        /// </summary>
        readonly string dtmFolder;
        /// <summary>
        /// Bit mask of trace event types; DoTraceEvent drops any event whose flags share no bit
        /// with it.
        /// </summary>
        Fdt.Frame.TraceEventType dtmTraceEventType;
        DtmManifest dtmManifest;
        IDtmInfoBuilder2 dtmInfoBuilder2;
        /// <summary>
        /// Raised from LoadDtmInfoBuilder each time a builder proxy is created, before Init runs on
        /// it.
        /// </summary>
        MelmeNix.Runtime.DTMCatalogFoundDtmCreatedEventHandler foundDtmCreatedHandlers;

        internal DtmManifestReaderFdt3(MelmeNix.Runtime.IBaseAspects aspectsProvider, string manifestFile)
            : base(aspectsProvider) 
        {
            dtmFile = manifestFile;
            dtmFileRelative = MelmeNix.Runtime.Utilities.Fdt3.DeploymentAndRegistryFdt3.DtmFilePathToRelative(dtmFile);
            dtmFolder = Path.GetDirectoryName(dtmFile);
            // The mask comes from the settings through GetFdt3TraceLevel, with the Critical,
            // Error, Warning and Information combination passed in as well.
            dtmTraceEventType = InternalFactoryFdt3.GetFdt3TraceLevel(base.Settings,
                TraceEventType.Critical | TraceEventType.Error | TraceEventType.Warning | TraceEventType.Information);
        }

        public void Dispose() 
        {
            if (dtmInfoBuilder2 != null) 
            {
                try 
                {
                    // A failure while disposing the builder is logged and not rethrown, so Dispose
                    // itself does not throw for it.
                    dtmInfoBuilder2.Dispose();
                } 
                catch (Exception ex) 
                {
                    LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Exception, DtmRuntimeFdt3Resources.DtmManifestReaderExceptionOnDtmDispose, ex);
                }
                // Clearing the field makes a second Dispose do nothing; a later query would create
                // a new builder.
                dtmInfoBuilder2 = null;
            }
        }

        #region DTMCatalog.IDtmManifestReader Members

        public event MelmeNix.Runtime.DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated 
        {
            add { foundDtmCreatedHandlers += value; }
            remove { foundDtmCreatedHandlers -= value; }
        }

        public string DtmRootPath 
        {
            get { return dtmFolder; }
        }

        /// <summary>
        /// Returns the cached instance, so every call after the first gives the same object.
        /// </summary>
        public DtmManifest GetDtmManifest() 
        {
            LoadDtmManifest();
            return dtmManifest;
        }

        public IDtmInfoBuilder2 GetDtmInfoBuilder() 
        {
            LoadDtmManifest();
            LoadDtmInfoBuilder();
            return dtmInfoBuilder2;
        }

        #endregion

        #region Fdt3Frame.IDtmManifestReader Members

        public FdtList<TypeInfo> GetSupportedTypes() 
        {
            LoadDtmManifest();
            LoadDtmInfoBuilder();
            // End is called at once with Begin's result and null callback and state, so the caller
            // gets the list as if the call were synchronous.
            IAsyncResult result = dtmInfoBuilder2.BeginGetSupportedTypes(null, null, null);
            return dtmInfoBuilder2.EndGetSupportedTypes(result);
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid protocol, BusCategory bus) 
        {
            LoadDtmManifest();
            LoadDtmInfoBuilder();
            return dtmInfoBuilder2.GetDeviceIdentInfo(protocol, bus);
        }

        public System.Drawing.Icon GetFdtIcon(string name) 
        {
            LoadDtmManifest();
            LoadDtmInfoBuilder();
            // The builder returns an FDT datatype for the icon, which the helper converts to a
            // System.Drawing.Icon.
            return MelmeNix.Runtime.Utilities.Fdt3.Fdt3DatatypeHelper.GetIcon(dtmInfoBuilder2.GetFdtIcon(name));
        }

        public System.Drawing.Bitmap GetFdtBitmap(string name) 
        {
            LoadDtmManifest();
            LoadDtmInfoBuilder();
            return MelmeNix.Runtime.Utilities.Fdt3.Fdt3DatatypeHelper.GetBitmap(dtmInfoBuilder2.GetFdtBitmap(name));
        }

        #endregion

        #region Fdt3Frame.ITrace Members

        void ITrace.TraceEvent(TraceEventType eventType, string classification, string message, ISerializable[] args) 
        {
            DoTraceEvent(eventType, classification, message, args);
        }

        void ITrace.TraceEvent(TraceEventType eventType, string classification, string message) 
        {
            // The two-argument overload forwards an empty argument array, so DoTraceEvent sets
            // Data to an empty array rather than null.
            DoTraceEvent(eventType, classification, message, new ISerializable[0]);
        }

        #endregion

        /// <summary>
        /// Exceptions from opening or deserializing the file propagate to the caller; the XmlReader
        /// is disposed either way.
        /// </summary>
        private static TManifest DeserializeManifest<TManifest>(string filePath) where TManifest : Fdt.FdtDatatype<TManifest> 
        {
            Type type = typeof(TManifest);
            using (XmlReader reader = XmlReader.Create(filePath)) 
            {
                DataContractSerializer ser = new DataContractSerializer(type);
                return (TManifest)ser.ReadObject(reader);
            }
        }

        private string EnsureUiManifestPath(string dtmUIManifest) 
        {
            if (Path.IsPathRooted(dtmUIManifest))
            {
                if (File.Exists(dtmUIManifest))
                {
                    return dtmUIManifest;
                }
                else
                {
                    // GetFileName gives null only for null input, and the fallback keeps
                    // Path.Combine from receiving null.
                    dtmUIManifest = Path.GetFileName(dtmUIManifest) ?? string.Empty;
                }
            }
            string uiManifestFullPath = Path.Combine(MelmeNix.Runtime.Utilities.Fdt3.DeploymentAndRegistryFdt3.GetDtmGuiFolder(dtmFolder), dtmUIManifest);

            if (!File.Exists(uiManifestFullPath)) 
            {
                string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmRegistryExceptionUiManifestFileNotFound, uiManifestFullPath);
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, message);
                // A missing file is logged as an error and then thrown, so callers get the same
                // message that was logged.
                throw new DtmRegistryException(message);
            }

            return uiManifestFullPath;
        }


        /// <summary>
        /// Reads the DTM manifest file once per reader.
        /// </summary>
        private void LoadDtmManifest()
        {
            if (dtmManifest == null)
            {
                dtmManifest = DeserializeManifest<DtmManifest>(dtmFile);
            }
        }

        /// <summary>
        /// Reads a web UI manifest the DTM manifest refers to, from the DTM's GUI folder unless the reference is a path
        /// of an existing file.
        /// </summary>
        public DtmWebUiManifest ReadDtmUiManifest(string uiManifestRef)
        {
            return DeserializeManifest<DtmWebUiManifest>(EnsureUiManifestPath(uiManifestRef));
        }

        private void LoadDtmInfoBuilder() 
        {
            // The builder is created once per reader; later calls reuse it until Dispose or a
            // failed load clears it.
            if (dtmInfoBuilder2 != null)
                return;
            string message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmManifestReaderLoadDtmInfoProviderBegin, dtmFileRelative);
            LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Information, message);
            try {
                // dtmManifest must already be loaded here; every caller runs LoadDtmManifest
                // first.
                if (dtmManifest.DtmInfoBuilderRef == null) {
                    throw new DtmRegistryException("Manifest does not provide any IDtmInfoBuilder reference");
                }
                DynamicClassReference dtmInfoBuilderRef = dtmManifest.DtmInfoBuilderRef;
                // The codebase text is only used in the log message below; "<nopath>" marks a
                // reference without an assembly path.
                string codebase = dtmInfoBuilderRef.AssemblyInfo.Path != null ? dtmInfoBuilderRef.AssemblyInfo.Path.ToString() : "<nopath>";
                message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmManifestReaderLoadDtmInfoProviderState, dtmInfoBuilderRef.AssemblyInfo.Name, codebase, dtmInfoBuilderRef.ClassName);
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Information, message);

                DtmObjectLoadingInfo dtmObjectLoadingInfo = new DtmObjectLoadingInfo();
                dtmObjectLoadingInfo.DtmRootPath = dtmFolder;
                dtmObjectLoadingInfo.DtmObjectRef = dtmInfoBuilderRef;

                IObjectLoader webUIObjectLoader = base.IocContainer.Resolve<IObjectLoader>(true);
                this.dtmInfoBuilder2 = webUIObjectLoader.CreateDtmInfoBuilderProxy(dtmObjectLoadingInfo);
                // The same event args object is used for the handlers and for Init, so DtmInitData
                // is read only after every handler has run.
                MelmeNix.Runtime.FoundFdt3DtmCreatedEventArgs ea = new MelmeNix.Runtime.FoundFdt3DtmCreatedEventArgs(this.dtmManifest, this.dtmInfoBuilder2);
                if (foundDtmCreatedHandlers != null)
                    foundDtmCreatedHandlers(this, (MelmeNix.Runtime.FoundDtmCreatedEventArgs)ea);

                // The reader passes itself as the trace sink, which routes the builder's trace
                // output into ITrace.TraceEvent.
                dtmInfoBuilder2.Init(dtmObjectLoadingInfo.DtmRootPath, ea.DtmInitData, this);
            }
            catch (Exception ex) {
                // A builder that failed to initialise is not kept, so a later call tries again.
                dtmInfoBuilder2?.Dispose();
                // The proxy may exist but have failed in the handlers or in Init; it is disposed
                // and cleared so the next call starts from scratch.
                dtmInfoBuilder2 = null;
                message = string.Format(CultureInfo.InvariantCulture, DtmRuntimeFdt3Resources.DtmManifestReaderLoadDtmInfoProviderFailure, dtmFileRelative);
                // The failure is logged twice: once as a user-facing message built from the
                // exception chain, once with the full exception.
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Error, MelmeNix.Runtime.Utilities.ErrorMessageForUser.BuildFromExceptionChain(ex, message));
                LogEvent(MelmeNix.Runtime.LogEventTypeEnum.Exception, ex.Message, ex);
                throw new DtmRegistryException(message, ex);
            }
        }

        void DoTraceEvent(TraceEventType eventType, string classification, string message, ISerializable[] args) 
        {
            // Example: with a mask of Error and Warning, an Information event ANDs to zero and is
            // dropped without logging.
            if ((eventType & this.dtmTraceEventType) == 0)
                return;
            MelmeNix.Runtime.LogEvent evt = new MelmeNix.Runtime.LogEvent 
            {
                Type = MelmeNix.DtmRuntime.Fdt3.Frame.TraceCallback.ToLogEventType(eventType),
                Classification = classification,
                Source = this.dtmFileRelative,
                Message = message,
                Data = args == null 
                    ? null 
                    : args.OfType<object>().ToArray()
            };

            base.LogEvent(evt);
        }
    }
}
