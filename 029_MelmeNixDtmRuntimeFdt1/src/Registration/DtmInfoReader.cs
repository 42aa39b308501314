/*
 * Lists the DTM classes registered under the FDT1 component categories, then walks them one at a
 * time and starts each in an InfoReaderDtmContainer to read its information XML or device
 * identification. EnumRegisteredDtms must run first: it fills the ordered DtmEntry list and resets
 * the cursor index. FirstDtmEntry and NextDtmEntry move the cursor and replace the current
 * container, and the Get and Check methods start or query the DTM in it. In the sharedProcess
 * threading model every container gets one surrogate process, shut down in Dispose. Container
 * errors and created-DTM notifications are re-raised through this object's events.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Globalization;
using Fdt.Dtm;
using MelmeNix.DtmRuntime.Common.BusinessLogic;
using MelmeNix.DtmRuntime.Common.Utilities;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.DtmRuntime.Fdt1.Utilities;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    /// <summary>
    /// The implementation of a DTM Info Reader.
    /// </summary>
    internal class DtmInfoReader : BaseAspectsFdt1, System.IDisposable, IDtmInfoReader2
    {
        #region Constructor
        public DtmInfoReader(Runtime.IBaseAspects aspects)
            : base(aspects)
        {
            // The threading model is read once from the settings, with the enum's default value as
            // fallback. Because the field is readonly, the choice holds for this reader's whole
            // life.
            _dtmThreadingModel = DtmContainerManagerFdt1.GetFdt1CatalogUpdateThreadingModel(this.Settings, default(DTMThreadingModelEnum));
        }

        #endregion


        #region Attributes

        private readonly Runtime.DTMThreadingModelEnum _dtmThreadingModel;

        /// <summary>
        /// This is the ordered, de-duplicated candidate list built by EnumRegisteredDtms, and it
        /// stays null until that method gets past creating the category manager. _indexProgId is
        /// the cursor into it.
        /// </summary>
        private System.Collections.Generic.IList<Runtime.DtmEntry> _dtmProgIDListDisplayed = null;
        private int _indexProgId = 0;
        /// <summary>
        /// This is the container for the DTM at the cursor, and it is null when none is open.
        /// FirstDtmEntry and NextDtmEntry replace it, and the Get and Check methods create it on
        /// demand.
        /// </summary>
        private InfoReaderDtmContainer _dtmInfoReader = null;
        private Runtime.DtmEntry _currentDtmEntry;
        /// <summary>
        /// This field is assigned only in the sharedProcess threading model. Otherwise it stays
        /// null, and each container receives null.
        /// </summary>
        private Surrogate.IFdt1SurrogateProcess _surrogateProcess = null;

        #endregion


        #region Events and Event Handlers

        private Runtime.DTMErrorEventHandler _dtmError = null;
        /// <summary>
        /// Raised when the container of the DTM that is currently read reports an error.
        /// </summary>
        public event Runtime.DTMErrorEventHandler DtmError
        {
            // This is a lock-free add. It combines the handler with a snapshot and publishes the
            // result only if the field still holds that snapshot. If another thread changed the
            // field in the meantime, CompareExchange returns the newer value and the loop retries
            // with it, so no concurrent subscription is lost.
            add
            {
                Runtime.DTMErrorEventHandler thread_safe_event = this._dtmError;
                Runtime.DTMErrorEventHandler event_to_swap_out;
                do
                {
                    event_to_swap_out = thread_safe_event;
                    Runtime.DTMErrorEventHandler new_do_to_event = (Runtime.DTMErrorEventHandler)System.Delegate.Combine(event_to_swap_out, value);
                    thread_safe_event = System.Threading.Interlocked.CompareExchange<Runtime.DTMErrorEventHandler>(ref this._dtmError, new_do_to_event, event_to_swap_out);
                }
                while ((object)thread_safe_event != (object)event_to_swap_out);
            }
            // This uses the same compare-and-swap loop with Delegate.Remove. Removing a handler
            // that is not subscribed leaves the field unchanged.
            remove
            {
                Runtime.DTMErrorEventHandler thread_safe_event = this._dtmError;
                Runtime.DTMErrorEventHandler event_to_swap_out;
                do
                {
                    event_to_swap_out = thread_safe_event;
                    Runtime.DTMErrorEventHandler new_do_to_event = (Runtime.DTMErrorEventHandler)System.Delegate.Remove(event_to_swap_out, value);
                    thread_safe_event = System.Threading.Interlocked.CompareExchange<Runtime.DTMErrorEventHandler>(ref this._dtmError, new_do_to_event, event_to_swap_out);
                }
                while ((object)thread_safe_event != (object)event_to_swap_out);
            }
        }


        private Runtime.DTMCatalogFoundDtmCreatedEventHandler _foundDtmCreated = null;
        /// <summary>
        /// Provides all information about a found a DTM which was created.
        /// </summary>
        public event Runtime.DTMCatalogFoundDtmCreatedEventHandler FoundDtmCreated
        {
            // This uses the same compare-and-swap retry loop as the DtmError accessors.
            add
            {
                Runtime.DTMCatalogFoundDtmCreatedEventHandler thread_safe_event = this._foundDtmCreated;
                Runtime.DTMCatalogFoundDtmCreatedEventHandler event_to_swap_out;
                do
                {
                    event_to_swap_out = thread_safe_event;
                    Runtime.DTMCatalogFoundDtmCreatedEventHandler new_do_to_event = (Runtime.DTMCatalogFoundDtmCreatedEventHandler)System.Delegate.Combine(event_to_swap_out, value);
                    thread_safe_event = System.Threading.Interlocked.CompareExchange<Runtime.DTMCatalogFoundDtmCreatedEventHandler>(ref this._foundDtmCreated, new_do_to_event, event_to_swap_out);
                }
                while ((object)thread_safe_event != (object)event_to_swap_out);
            }
            remove
            {
                Runtime.DTMCatalogFoundDtmCreatedEventHandler thread_safe_event = this._foundDtmCreated;
                Runtime.DTMCatalogFoundDtmCreatedEventHandler event_to_swap_out;
                do
                {
                    event_to_swap_out = thread_safe_event;
                    Runtime.DTMCatalogFoundDtmCreatedEventHandler new_do_to_event = (Runtime.DTMCatalogFoundDtmCreatedEventHandler)System.Delegate.Remove(event_to_swap_out, value);
                    thread_safe_event = System.Threading.Interlocked.CompareExchange<Runtime.DTMCatalogFoundDtmCreatedEventHandler>(ref this._foundDtmCreated, new_do_to_event, event_to_swap_out);
                }
                while ((object)thread_safe_event != (object)event_to_swap_out);
            }
        }

        #endregion


        /// <summary>
        /// Closes the open container first, then shuts down the surrogate process the containers
        /// may share. The field is cleared so that a second Dispose skips it.
        /// </summary>
        public void Dispose()
        {
            if (_dtmInfoReader != null)
            {
                ShutdownDtmInfoReader();
            }

            if (_surrogateProcess != null)
            {
                _surrogateProcess.Shutdown(true);
                _surrogateProcess = null;
            }

            System.GC.SuppressFinalize(this);
        }


        /// <summary>
        /// Builds the candidate list in this order: device DTMs, then communication and DTM2
        /// gateway DTMs, then generic DTMs, then the gateway and embedded-device gateway
        /// categories. The de-duplication at the end keeps the first entry per ProgId, so this
        /// order decides which category wins. For example, a ProgId found as DD under CATEGORY_DTM
        /// and also under CATEGORY_DTM11_GATEWAY is kept only as a Device entry. Returns the list
        /// size, or 0 when no category manager could be created; in that case the previous list is
        /// left as it was.
        /// </summary>
        public int EnumRegisteredDtms()
        {
            IFdtCategoryManager dtmCategoryManager;
            try
            {
                // create a new CategoryManager that has previously been cleared.
                dtmCategoryManager = CreateCategoryManagerWithClearCache();
            }
            catch (Exception e)
            {
                string exceptionMessage =
                    DtmCatalogResources.LogExceptionDtmCatalogBuildFailed +
                    System.Environment.NewLine + e.Message;

                this.LogEvent(Runtime.LogEventTypeEnum.Exception, exceptionMessage);
                return 0;
            }

            try
            {
                // A failed category enumeration is swallowed, and the loop below still reads
                // whatever GetFirstProgId returns.
                dtmCategoryManager.EnumClassesOfCategory(Fdt.Dtm.DtmCategoriesConstFdt1.CATEGORY_DTM);
            }
            catch { }


            List<Runtime.DtmEntry> fdt11DeviceDtmsList1 = new List<Runtime.DtmEntry>();
            List<Runtime.DtmEntry> fdt12CommDtmsList1 = new List<Runtime.DtmEntry>();
            List<Runtime.DtmEntry> fdt12GwDtmsList1 = new List<Runtime.DtmEntry>();

            string progID = dtmCategoryManager.GetFirstProgId();
            while (progID != null)
            {
                // Each ProgId goes to the first list it matches, and anything neither DD nor
                // communication counts as generic. Entries from this CATEGORY_DTM pass get false
                // as the third DtmEntry argument.
                if (dtmCategoryManager.IsClassOfCategory(progID, DtmCategoriesConstFdt1.CATEGORY_DTM10_DD))
                {
                    fdt11DeviceDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Device, false));
                }
                else if (dtmCategoryManager.IsClassOfCategory(progID, DtmCategoriesConstFdt1.CATEGORY_DTM10_COMM))
                {
                    fdt12CommDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Device, false));
                }
                else
                {
                    // If not DD or communication, then add as GenericDTM
                    fdt12GwDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Generic, false));
                }

                progID = dtmCategoryManager.GetNextProgId();
            }

            try
            {
                dtmCategoryManager.EnumClassesOfCategory(Fdt.Dtm.DtmCategoriesConstFdt1.CATEGORY_DTM2);
            }
            catch { }

            progID = dtmCategoryManager.GetFirstProgId();
            while (progID != null)
            {
                // The CATEGORY_DTM2 pass uses the same classification plus a gateway check, and
                // gives true as the third argument. DTM2 gateways go into the communication list,
                // so they come before generic entries.
                if (dtmCategoryManager.IsClassOfCategory(progID, DtmCategoriesConstFdt1.CATEGORY_DTM10_DD))
                {
                    fdt11DeviceDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Device, true));
                }
                else if (dtmCategoryManager.IsClassOfCategory(progID, DtmCategoriesConstFdt1.CATEGORY_DTM10_COMM))
                {
                    fdt12CommDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Device, true));
                }
                else if (dtmCategoryManager.IsClassOfCategory(progID, DtmCategoriesConstFdt1.CATEGORY_DTM11_GATEWAY))
                {
                    fdt12CommDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Gateway, true));
                }
                else
                {
                    // If not DD, communication or Gateway, then add as GenericDTM
                    fdt12GwDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Generic, true));
                }

                progID = dtmCategoryManager.GetNextProgId();
            }

            // Build up the list of entries in the correct order
            foreach (Runtime.DtmEntry dtmEntry in fdt12CommDtmsList1)
            {
                // fdt11DeviceDtmsList1 becomes the combined list: communication entries and then
                // generic ones follow the device entries.
                fdt11DeviceDtmsList1.Add(dtmEntry);
            }

            foreach (Runtime.DtmEntry dtmEntry in fdt12GwDtmsList1)
            {
                fdt11DeviceDtmsList1.Add(dtmEntry);
            }

            // Gateway & Gateway with embedded devices
            try
            {
                // Gateway-category classes are appended last with false as the third argument. Any
                // ProgId already found under CATEGORY_DTM or CATEGORY_DTM2 is dropped by the
                // de-duplication below.
                dtmCategoryManager.EnumClassesOfCategory(Fdt.Dtm.DtmCategoriesConstFdt1.CATEGORY_DTM11_GATEWAY);
            }
            catch { }

            progID = dtmCategoryManager.GetFirstProgId();
            while (progID != null)
            {
                fdt11DeviceDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Gateway, false));
                progID = dtmCategoryManager.GetNextProgId();
            }

            try
            {
                dtmCategoryManager.EnumClassesOfCategory(Fdt.Dtm.DtmCategoriesConstFdt1.CATEGORY_DTM11_GATEWAY_EMBEDDEVDEV);
            }
            catch { }

            progID = dtmCategoryManager.GetFirstProgId();
            while (progID != null)
            {
                fdt11DeviceDtmsList1.Add(new Runtime.DtmEntry(progID, Fdt.Dtm.DtmCategory.Gateway, false));
                progID = dtmCategoryManager.GetNextProgId();
            }

            // Created unique list of candidate dtms to be installed
            this._dtmProgIDListDisplayed = new List<Runtime.DtmEntry>();
            foreach (Runtime.DtmEntry dtmEntry in fdt11DeviceDtmsList1)
            {
                // A linear search for each entry keeps the first occurrence of each ProgId in list
                // order.
                if (!this._dtmProgIDListDisplayed.Any(x => x.ProgId == dtmEntry.ProgId))
                {
                    this._dtmProgIDListDisplayed.Add(dtmEntry);
                }
            }

            // The cursor is reset so that CurrentDtmEntry and the walk start at the head of the
            // new list.
            this._indexProgId = 0;
            return this._dtmProgIDListDisplayed.Count;
        }


        /// <summary>
        /// Moves the cursor to the first entry and creates a container for it without starting the
        /// DTM. On an empty list no container is created and null is returned. Any failure,
        /// including a call while the list is still null, is rethrown as a RuntimeFrameException.
        /// </summary>
        public Runtime.DtmEntry FirstDtmEntry()
        {
            _indexProgId = 0;

            try
            {
                if (_dtmProgIDListDisplayed.Count > 0)
                {
                    _currentDtmEntry = _dtmProgIDListDisplayed[_indexProgId];
                    _dtmInfoReader = CreateDtmInfoReader();
                }

                return CurrentDtmEntry();
            }
            catch (Exception e)
            {
                throw Runtime.Exceptions.RuntimeFrameException.GetCausalException(this, e.Message, e);
            }
        }


        /// <summary>
        /// Closes the current container and ignores shutdown errors, so one failing DTM does not
        /// stop the walk, then advances the cursor. Callers stop after Count - 1 calls, because
        /// past the end the list indexer throws and no new container is created.
        /// </summary>
        public Runtime.DtmEntry NextDtmEntry()
        {
            if (_dtmInfoReader != null)
            {
                try
                {
                    ShutdownDtmInfoReader();
                }
                catch (Exception) { }
            }

            _indexProgId++;

            _currentDtmEntry = _dtmProgIDListDisplayed[_indexProgId];
            _dtmInfoReader = CreateDtmInfoReader();

            return _currentDtmEntry;
        }


        /// <summary>
        /// Every call starts the current entry's DTM in the container, using FDT 1.2 type info and
        /// the FoundDtmCreated forwarder. It then returns the DTM's information XML, together with
        /// the entry's category and the DTM object the container holds.
        /// </summary>
        public string GetDtmInformationXml(out Fdt.Dtm.DtmCategory dtmCategory, out Ralronex.Fdt100.IDtm iDtm)
        {
            if (_dtmInfoReader == null)
            {
                _dtmInfoReader = CreateDtmInfoReader();
            }

            CreateInfoReaderDtmContainer();
            dtmCategory = _currentDtmEntry.Type;
            iDtm = _dtmInfoReader.Fdt12XDtmObject;

            return _dtmInfoReader.GetDtmInformationXml();
        }


        /// <summary>
        /// A container is started only when none is open, using the requested FDT version and no
        /// created-DTM callback; an open container is reused as it is. When the DTM object does not
        /// implement IDtmInformation2, the method returns an empty string with hasIDtmInformation2
        /// false. Otherwise the request XML is turned into a type request, the vendor id is
        /// upper-cased with the invariant culture, and a failing DTM call is wrapped in a
        /// DTMException carrying the method name.
        /// </summary>
        public string GetDeviceIdentification(string deviceRequestXml, string vendorId, Runtime.FDTVersion fdtVersion, out bool hasIDtmInformation2)
        {
            if (_dtmInfoReader == null)
            {
                _dtmInfoReader = CreateDtmInfoReader();
                _currentDtmEntry = _dtmProgIDListDisplayed[_indexProgId];

                Runtime.ITypeInfoProviderFdt1 typeInfo = base.IocContainer.Resolve<IDtmRuntimeFactoryFdt1>().CreateTypeInfoProvider(
                    _currentDtmEntry.Type,
                    _currentDtmEntry.ProgId,
                    string.Empty,
                    fdtVersion);

                _dtmInfoReader.StartNewDtm(typeInfo, _currentDtmEntry.IsDotNetClr2Dtm, null);
            }

            Ralronex.Fdt100.IDtmInformation2 iDtmInformation2 = _dtmInfoReader.Fdt12XDtmObject as Ralronex.Fdt100.IDtmInformation2;
            if (iDtmInformation2 == null)
            {
                hasIDtmInformation2 = false;
                return string.Empty;
            }
            else
            {
                hasIDtmInformation2 = true;
            }

            string deviceTypeRequestString = Runtime.Utilities.Fdt1.XmlFunctions.CreateTypeRequestXml(deviceRequestXml);


            // Log this and re-wrap exception
            string methodName = GetMethodName();
            // The call is logged under the name from GetMethodName before the DTM is invoked.
            LogEvent(Runtime.LogEventTypeEnum.Calling, methodName, DtmCatalogResources.LogInfoCallIDtmInformation2GetDeviceIdentificationInformationFunction);

            try
            {
                return iDtmInformation2.GetDeviceIdentificationInformation(
                    deviceTypeRequestString,
                    vendorId.ToUpper(CultureInfo.InvariantCulture));
            }
            catch (Exception e)
            {
                throw new Runtime.Exceptions.DTMException(
                    this,
                    methodName,
                    DtmCatalogResources.DtmExceptionIDtmInformation2GetDeviceIdentificationInformationCallFailed,
                    e);
            }
        }


        /// <summary>
        /// Starts the DTM only when no container exists. With an open container, the object it
        /// already holds is tested as it is.
        /// </summary>
        public bool CheckForIDtmInformation2()
        {
            if (_dtmInfoReader == null)
            {
                _dtmInfoReader = CreateDtmInfoReader();
                CreateInfoReaderDtmContainer();
            }

            return _dtmInfoReader.Fdt12XDtmObject is Ralronex.Fdt100.IDtmInformation2;
        }


        /// <summary>
        /// Creates a new instance of the Category Manager with the cache cleared.
        /// </summary>
        /// <returns>A category manager with a newly created cache</returns>
        protected virtual IFdtCategoryManager CreateCategoryManagerWithClearCache()
        {
            IFdtCategoryManager fdtCategoryManager = this.IocContainer.Resolve<IFdtCategoryManager>();
            fdtCategoryManager.ClearCache();
            return fdtCategoryManager;
        }


        // Called when reading information from a DTM
        private void CreateInfoReaderDtmContainer()
        {
            Runtime.ITypeInfoProviderFdt1 typeInfo;
            // The type info always targets FDT 1.2, whatever FDT version the entry itself uses.
            typeInfo = base.IocContainer.Resolve<IDtmRuntimeFactoryFdt1>().CreateTypeInfoProvider(
                _currentDtmEntry.Type,
                _currentDtmEntry.ProgId,
                string.Empty,
                Runtime.FDTVersion.FdtVersion12);

            // Start failures are wrapped in a RuntimeFrameException.
            try
            {
                _dtmInfoReader.StartNewDtm(typeInfo, _currentDtmEntry.IsDotNetClr2Dtm, new Runtime.DTMCatalogFoundDtmCreatedEventHandler(Instance_FoundDtmCreated));
            }
            catch (Exception e)
            {
                throw new Runtime.Exceptions.RuntimeFrameException(
                    this,
                    DtmCatalogResources.RuntimeFrameExceptionCouldNotStartDtm,
                    e);
            }
        }


        // Re-Raise message from the InfoReaderDTMContainer
        private void Instance_DtmError(object source, string exceptionLevel, string message)
        {
            // Generate our callback
            Runtime.DTMErrorEventHandler handler = this._dtmError;
            // The field is copied to a local first, so a concurrent unsubscribe between the null
            // check and the call cannot leave a null delegate to invoke.
            if (handler != null)
            {
                handler(source, exceptionLevel, message);
            }
        }


        private void Instance_FoundDtmCreated(object source, Runtime.FoundDtmCreatedEventArgs e)
        {
            if (this._foundDtmCreated != null)
            {
                this._foundDtmCreated(source, e);
            }
        }


        // This is used to create DTM Information
        private InfoReaderDtmContainer CreateDtmInfoReader()
        {
            // In the sharedProcess model, one surrogate process serves every container this reader
            // creates, and it is created on first use.
            if (_dtmThreadingModel == Runtime.DTMThreadingModelEnum.sharedProcess)
            {
                if (_surrogateProcess == null)
                {
                    _surrogateProcess = base.IocContainer.Resolve<IFdt1SurrogateProcessFactory>().CreateFdt1Surrogate();
                }
                else
                {
                    // Trap case where process pointer may be stale
                    try
                    {
                        // Reading ProcessId serves only as a liveness probe; an exception means
                        // the surrogate can no longer be reached.
                        int pid = _surrogateProcess.SurrogateController.ProcessId;
                    }
                    catch (Exception)
                    {
                        // The finally assigns a fresh surrogate even if Shutdown throws, although
                        // that exception still leaves this method.
                        try
                        {
                            _surrogateProcess.Shutdown(true);
                        }
                        finally
                        {
                            _surrogateProcess = base.IocContainer.Resolve<IFdt1SurrogateProcessFactory>().CreateFdt1Surrogate();
                        }
                    }
                }
            }

            // The container receives this reader, the entry's category, the threading model and
            // the surrogate, which is null outside sharedProcess.
            InfoReaderDtmContainer instance = new InfoReaderDtmContainer(this, this._currentDtmEntry.Type, this._dtmThreadingModel, _surrogateProcess);
            instance.DtmError += new System.Action<object, string, string>(Instance_DtmError);
            return instance;
        }


        private void ShutdownDtmInfoReader()
        {
            // Unhook error event handler and shutdown DTM
            _dtmInfoReader.DtmError -= new System.Action<object, string, string>(Instance_DtmError);
            // Delegate removal matches on target and method, so the newly built delegate above
            // detaches the one added in CreateDtmInfoReader. Clearing the field afterwards tells
            // the other methods that no container is open.
            _dtmInfoReader.ShutdownDtm();
            _dtmInfoReader = null;
        }


        private Runtime.DtmEntry CurrentDtmEntry()
        {
            // Returns null when the list has not been built or the cursor is past its end, for
            // example on an empty list after EnumRegisteredDtms.
            if (this._dtmProgIDListDisplayed != null && this._dtmProgIDListDisplayed.Count > this._indexProgId)
            {
                return this._dtmProgIDListDisplayed[this._indexProgId];
            }

            return null;
        }


        /// <summary>
        /// Returns the method name used when logging calls to the current DTM.
        /// </summary>
        private string GetMethodName()
        {
            Runtime.DtmEntry dtmEntry = this.CurrentDtmEntry();
            if (dtmEntry == null)
            {
                return string.Empty;
            }

            // Keeps the ProgId up to its first dot: "Vendor.Device.1" gives
            // "Vendor.GetDeviceIdentificationInformation". A ProgId without a dot is used whole.
            string progId = dtmEntry.ProgId.Split('.')[0];
            string result = progId + "." + "GetDeviceIdentificationInformation";


            return result;
        }
    }
}
