/*
 * Builds a list of registered DTM classes from the FDT component categories and walks it entry by
 * entry, hosting each DTM in a container to read its information XML or device identification.
 * EnumRegisteredDtms fills _dtms and must run before FirstDtmEntry, NextDtmEntry or the reading
 * methods, which all index into that list through the shared _enumIndex and _entry. Each entry
 * gets its own container, created when the walk reaches it and shut down when the walk moves on or
 * in Dispose. In the sharedProcess threading model one surrogate process serves all containers and
 * is replaced when it no longer answers.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.Registration
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Fdt.Dtm;
    using Ralronex.Fdt100;
    using MelmeNix.Runtime.Exceptions;
    using MelmeNix.Runtime.Fdt1Runtime.Project;
    using MelmeNix.Runtime.Resources;

    internal class DtmInfoReader : BaseAspects, IDisposable, IDtmInfoReader
    {
        /// <summary>
        /// Read once from settings, defaulting to sharedThread; because it is readonly and only the
        /// sharedProcess branch creates a surrogate, _dtmProcess stays null in every other model.
        /// </summary>
        private readonly DTMThreadingModelEnum _dtmThreadingModel;
        /// <summary>
        /// Null until EnumRegisteredDtms succeeds; holds one entry per ProgId, ordered channels,
        /// then communication classes, then devices, then bus masters.
        /// </summary>
        private IList<DtmEntry> _dtms;
        /// <summary>
        /// Position of the current entry in _dtms; reset to 0 by EnumRegisteredDtms and
        /// FirstDtmEntry, advanced only by NextDtmEntry.
        /// </summary>
        private int _enumIndex;
        private InfoReaderDtmContainer _fdt1DtmContainer;
        private DtmEntry _entry;
        private Fdt1SurrogateProcessWrapper _dtmProcess;

        public DtmInfoReader(BaseAspects baseAspects)
            : base(baseAspects)
        {
            this._dtmThreadingModel = Settings.GetFdt1CatalogUpdateThreadingModel(DTMThreadingModelEnum.sharedThread);
        }

        public event DTMErrorEventHandler DtmError;

        /// <summary>
        /// Shuts the current DTM down before the surrogate process that may host it.
        /// </summary>
        public void Dispose()
        {
            if (this._fdt1DtmContainer != null)
            {
                this.DisposeDtmContainer();
            }

            if (this._dtmProcess != null)
            {
                this._dtmProcess.Shutdown(true);
                this._dtmProcess = null;
            }

            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Enumerates the category manager once per category, sorts ProgIds into channel,
        /// communication and other lists, appends bus masters and returns the number of distinct
        /// ProgIds. If no manager can be obtained it logs the error and returns 0, leaving _dtms as
        /// it was.
        /// </summary>
        public int EnumRegisteredDtms()
        {
            IFdtCategoryManager mgr;
            try
            {
                mgr = this.CreateCategoryManagerWithClearCache();
            }
            catch (Exception exception)
            {
                var message = DTMCatalogResources.LogExceptionDtmCatalogBuildFailed + Environment.NewLine + exception.Message;
                this.LogEvent(LogEventTypeEnum.exception, message);
                return 0;
            }

            // A failing category enumeration is ignored so the remaining categories are still
            // read.
            try
            {
                mgr.EnumClassesOfCategory("CATID_FDT_DTM");
            }
            catch
            {
            }

            var channelClasses = new List<DtmEntry>();
            var communicationClasses = new List<DtmEntry>();
            var otherFdt12XClasses = new List<DtmEntry>();
            // ProgIds from CATID_FDT_DTM are stored with false as the third DtmEntry argument;
            // those from the CLR2.0 category below are stored with true.
            string srverProgId = mgr.GetFirstProgId();
            while (srverProgId != null)
            {
                if (mgr.IsClassOfCategory(srverProgId, "CATID_FDT_CHANNEL"))
                {
                    channelClasses.Add(new DtmEntry(srverProgId, DtmCategory.Communication, false));
                }
                else if (mgr.IsClassOfCategory(srverProgId, "CATID_FDT_COMMUNICATION"))
                {
                    communicationClasses.Add(new DtmEntry(srverProgId, DtmCategory.Communication, false));
                }
                else
                {
                    otherFdt12XClasses.Add(new DtmEntry(srverProgId, DtmCategory.Device, false));
                }

                srverProgId = mgr.GetNextProgId();
            }

            try
            {
                mgr.EnumClassesOfCategory("CATID_FDT_DTM_NET_CLR2.0");
            }
            catch
            {
            }

            srverProgId = mgr.GetFirstProgId();
            while (srverProgId != null)
            {
                if (mgr.IsClassOfCategory(srverProgId, "CATID_FDT_CHANNEL"))
                {
                    channelClasses.Add(new DtmEntry(srverProgId, DtmCategory.Communication, true));
                }
                else if (mgr.IsClassOfCategory(srverProgId, "CATID_FDT_COMMUNICATION"))
                {
                    communicationClasses.Add(new DtmEntry(srverProgId, DtmCategory.Communication, true));
                }
                else if (mgr.IsClassOfCategory(srverProgId, "CATID_FDT_BTM"))
                {
                    // Only the CLR2.0 pass recognizes a bus master class here; it is grouped with
                    // the communication classes but typed BusMaster.
                    communicationClasses.Add(new DtmEntry(srverProgId, DtmCategory.BusMaster, true));
                }
                else
                {
                    otherFdt12XClasses.Add(new DtmEntry(srverProgId, DtmCategory.Device, true));
                }

                srverProgId = mgr.GetNextProgId();
            }

            // Appending communication and then other entries behind the channel entries fixes the
            // final order: channels first, devices last before the bus masters added below.
            foreach (var entry in communicationClasses)
            {
                channelClasses.Add(entry);
            }

            foreach (var entry in otherFdt12XClasses)
            {
                channelClasses.Add(entry);
            }

            // search for all available BusMaster
            try
            {
                mgr.EnumClassesOfCategory("CATID_FDT_BTM");
            }
            catch
            {
            }

            srverProgId = mgr.GetFirstProgId();
            while (srverProgId != null)
            {
                channelClasses.Add(new DtmEntry(srverProgId, DtmCategory.BusMaster, false));
                srverProgId = mgr.GetNextProgId();
            }

            try
            {
                mgr.EnumClassesOfCategory("CATID_FDT_BTM_NET_CLR2.0");
            }
            catch
            {
            }

            srverProgId = mgr.GetFirstProgId();
            while (srverProgId != null)
            {
                channelClasses.Add(new DtmEntry(srverProgId, DtmCategory.BusMaster, false));
                srverProgId = mgr.GetNextProgId();
            }

            // remove duplicates
            this._dtms = new List<DtmEntry>();
            // Keeps the first entry per ProgId, so a class listed both as a DTM and as a bus
            // master keeps its earlier entry; e.g. a ProgId found as communication and again under
            // CATID_FDT_BTM stays Communication.
            foreach (var entry in channelClasses)
            {
                if (!this._dtms.Any(it => it.ProgId == entry.ProgId))
                {
                    this._dtms.Add(entry);
                }
            }

            // The index is reset so the next FirstDtmEntry or reading call starts at the first
            // entry.
            this._enumIndex = 0;
            return this._dtms.Count;
        }

        /// <summary>
        /// Positions on the first entry and prepares, but does not start, its container; returns
        /// null when the list is empty. Any failure, including a call before EnumRegisteredDtms, is
        /// rethrown through RuntimeFrameException.GetCausalException.
        /// </summary>
        public DtmEntry FirstDtmEntry()
        {
            this._enumIndex = 0;
            try
            {
                if (this._dtms.Count > 0)
                {
                    this._entry = this._dtms[this._enumIndex];
                    this._fdt1DtmContainer = this.CreateDtmContainer();
                }

                return this.CurrentDtmEntry();
            }
            catch (Exception ex)
            {
                throw RuntimeFrameException.GetCausalException(this, ex.Message, ex);
            }
        }

        /// <summary>
        /// Shuts down the previous entry's container, ignoring its errors so one faulty DTM does
        /// not stop the walk, then moves on. Callers bound the walk by the count from
        /// EnumRegisteredDtms, because past the last entry the list indexer throws.
        /// </summary>
        public DtmEntry NextDtmEntry()
        {
            if (this._fdt1DtmContainer != null)
            {
                try
                {
                    this.DisposeDtmContainer();
                }
                catch (Exception)
                {
                }
            }

            this._enumIndex++;
            this._entry = this._dtms[this._enumIndex];
            this._fdt1DtmContainer = this.CreateDtmContainer();
            return this._entry;
        }

        /// <summary>
        /// Starts the current entry's DTM as FDT 1.2 and returns its information XML, also handing
        /// out the entry's category and the started DTM object.
        /// </summary>
        public string GetDtmInformationXml(out DtmCategory type, out IDtm dtmObject)
        {
            if (this._fdt1DtmContainer == null)
            {
                this._fdt1DtmContainer = this.CreateDtmContainer();
            }

            this.StartDtm();

            type = this._entry.Type;
            dtmObject = this._fdt1DtmContainer.Fdt12XDtmObject;
            return this._fdt1DtmContainer.GetDtmInformationXml();
        }

        /// <summary>
        /// Starts a DTM with the caller's FDT version only when no container exists; an existing
        /// container is used as it is. Returns an empty string with interfaceSupported false when
        /// the DTM object does not implement IDtmInformation2.
        /// </summary>
        public string GetDeviceIdentification(
            string dtmDeviceTypeXml, string protocolId, FDTVersion fdtVersion, out bool interfaceSupported)
        {
            if (this._fdt1DtmContainer == null)
            {
                this._fdt1DtmContainer = this.CreateDtmContainer();
                this._entry = this._dtms[this._enumIndex];
                Fdt12xTypeInfoProvider fdt12xTypeInfoProvider = new Fdt12xTypeInfoProvider(
                    this._entry.Type, this._entry.ProgId, string.Empty, fdtVersion);
                this._fdt1DtmContainer.StartNewDtm(fdt12xTypeInfoProvider);
            }

            var deviceInfo = this._fdt1DtmContainer.Fdt12XDtmObject as IDtmInformation2;
            if (deviceInfo == null)
            {
                interfaceSupported = false;
                return string.Empty;
            }

            interfaceSupported = true;

            var deviceTypeRequest = XmlFunctions.CreateTypeRequestXml(dtmDeviceTypeXml);

            string loggingInfo = this.GetLoggingInfo();
            this.LogEvent(
                LogEventTypeEnum.fdtInfo,
                loggingInfo,
                DTMCatalogResources.LogInfoCallIDtmInformation2GetDeviceIdentificationInformationFunction);
            try
            {
                // The protocol id is upper-cased with the invariant culture, so the value passed
                // on does not depend on the current culture.
                var protocol = protocolId.ToUpper(System.Globalization.CultureInfo.InvariantCulture);
                string deviceIdentification = deviceInfo.GetDeviceIdentificationInformation(deviceTypeRequest, protocol);
                return deviceIdentification;
            }
            catch (Exception exc)
            {
                // Failures of the DTM call are wrapped in a DTMException that carries the same
                // ProgId prefix as the log entry.
                throw new DTMException(
                    this,
                    loggingInfo,
                    DTMCatalogResources.DtmExceptionIDtmInformation2GetDeviceIdentificationInformationCallFailed,
                    exc);
            }
        }

        /// <summary>
        /// Creates and starts a container only if none exists, then reports whether its DTM object
        /// implements IDtmInformation2.
        /// </summary>
        public bool CheckForIDtmInformation2()
        {
            if (this._fdt1DtmContainer == null)
            {
                this._fdt1DtmContainer = this.CreateDtmContainer();
                this.StartDtm();
            }

            var isDtmInformation2 = this._fdt1DtmContainer.Fdt12XDtmObject is IDtmInformation2;
            return isDtmInformation2;
        }

        /// <summary>
        /// Virtual so a derived class can supply the manager; the cache is cleared before the
        /// manager is handed to the enumeration.
        /// </summary>
        protected virtual IFdtCategoryManager CreateCategoryManagerWithClearCache()
        {
            var mgr = IocContainer.Resolve<IFdtCategoryManager>();
            mgr.ClearCache();
            return mgr;
        }

        /// <summary>
        /// Starts the DTM of _entry in the current container, always as FDT 1.2, and turns any
        /// start failure into a RuntimeFrameException.
        /// </summary>
        private void StartDtm()
        {
            Fdt12xTypeInfoProvider fdt12xTypeInfoProvider = new Fdt12xTypeInfoProvider(
                this._entry.Type, this._entry.ProgId, string.Empty, FDTVersion.FdtVersion12);

            try
            {
                this._fdt1DtmContainer.StartNewDtm(fdt12xTypeInfoProvider);
            }
            catch (Exception exc)
            {
                throw new RuntimeFrameException(this, DTMCatalogResources.RuntimeFrameExceptionCouldNotStartDtm, exc);
            }
        }

        private void RaiseDtmError(object sender, string dtmId, string message)
        {
            // Copying the delegate first means a handler removed between the check and the call
            // cannot cause a null invocation.
            var dtmError = this.DtmError;
            if (dtmError != null)
            {
                dtmError(sender, dtmId, message);
            }
        }

        /// <summary>
        /// Creates the surrogate on first use and, once it exists, checks it before each new
        /// container; every container forwards its DtmError events through RaiseDtmError.
        /// </summary>
        private InfoReaderDtmContainer CreateDtmContainer()
        {
            if (this._dtmThreadingModel == DTMThreadingModelEnum.sharedProcess)
            {
                if (this._dtmProcess == null)
                {
                    var dtmSurrogateFactory = IocContainer.Resolve<IFdt1SurrogateFactory>();
                    this._dtmProcess = dtmSurrogateFactory.CreateFdt1Surrogate();
                }
                else
                {
                    try
                    {
                        // Check if the shared process is still running. If it throws an exception the surrogate is not running
                        int processId = this._dtmProcess.SurrogateController.ProcessId;
                    }
                    catch (Exception)
                    {
                        try
                        {
                            this._dtmProcess.Shutdown(true);
                        }
                        finally
                        {
                            // Because this runs in a finally block, a new surrogate is created
                            // even when shutting down the unresponsive one throws, though that
                            // exception still leaves this method.
                            var dtmSurrogateFactory = IocContainer.Resolve<IFdt1SurrogateFactory>();
                            this._dtmProcess = dtmSurrogateFactory.CreateFdt1Surrogate();
                        }
                    }
                }
            }

            var fdt1DtmContainer = new InfoReaderDtmContainer(this, this._entry.Type, this._dtmThreadingModel, this._dtmProcess);
            fdt1DtmContainer.DtmError += this.RaiseDtmError;
            return fdt1DtmContainer;
        }

        /// <summary>
        /// Unsubscribing first means errors raised during shutdown are not forwarded; clearing the
        /// field makes the next step or reading call create a fresh container.
        /// </summary>
        private void DisposeDtmContainer()
        {
            this._fdt1DtmContainer.DtmError -= this.RaiseDtmError;
            this._fdt1DtmContainer.ShutdownDtm();
            this._fdt1DtmContainer = null;
        }

        /// <summary>
        /// Returns null instead of throwing when nothing has been enumerated or the index is past
        /// the end.
        /// </summary>
        private DtmEntry CurrentDtmEntry()
        {
            if (this._dtms != null && this._dtms.Count > this._enumIndex)
            {
                var dtmEntry = this._dtms[this._enumIndex];
                return dtmEntry;
            }

            return null;
        }

        private string GetLoggingInfo()
        {
            var entry = this.CurrentDtmEntry();

            if (entry == null)
            {
                return string.Empty;
            }

            // Uses the ProgId up to its first dot, e.g. "Vendor.Dtm.1" gives " [Vendor] "; a
            // ProgId without a dot is used whole.
            var progIdComplete = entry.ProgId.Split(new[] { '.' })[0];
            var loggingInfo = " [" + progIdComplete + "] ";
            return loggingInfo;
        }
    }
}
