using System;
using System.Globalization;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using Fdt.Dtm;
using Ralronex.Fdt100;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using ElveLinException = MelmeNix.Runtime.Exceptions.RuntimeFrameException;
using MelmeNix.Runtime.Utilities;
using static MelmeNix.Runtime.Utilities.DynamicWaitEvent;

using Process = System.Diagnostics.Process;

namespace MelmeNix.DtmRuntime.Fdt1.Registration
{
    ///<summary>
    /// Class: InfoReaderDtmContainer
    ///</summary>
    internal class InfoReaderDtmContainer : InfoReaderFrame
    {
        #region [Constructors]

        /// <summary>
        /// Constructor
        /// </summary>
        public InfoReaderDtmContainer(IBaseAspects aspects, DtmCategory category, DTMThreadingModelEnum threadingModel, MelmeNix.DtmRuntime.Surrogate.IFdt1SurrogateProcess process)
            : base(aspects)
        {
            this.syncObject = new object();

            this.dtmCategory = category;
            this.dtmThreadingModel = threadingModel;
            this.dtmSurrogateProcess = process;

            // Every container gets its own new GUID, passed to the DTM as its id in Environment.
            this.DtmId = Guid.NewGuid().ToString(StringUtil.GuidFormat);

            this.DtmProgId = string.Empty;

            // The event starts unsignalled, and ShutdownDtm disposes it and sets it to null.
            // (kernel32 events only on Windows; elsewhere a wait handle, as DynamicWaitEvent chooses)
            this.dtmCreationWaitHandle = Environment.OSVersion.Platform == PlatformID.Win32NT ? new Win32Event(false) : (WaitEventBase)new WaitHandleEvent(false);
            this.isDtmCreated = false;
            this.isPreparingReleaseOfDtm = false;
        }

        #endregion [Constructors]

        #region [Properties]

        /// <summary>
        /// The DTM FDT1.2.x COM interface
        /// </summary>
        public Ralronex.Fdt100.IDtm Fdt12XDtmObject { get; private set; }
        private void SetFdt12XDtmObject(Ralronex.Fdt100.IDtm pValue)
        {
            this.Fdt12XDtmObject = pValue;
        } // SetFdt12XDtmObject()

        /// <summary>
        /// ID string (GUID as string) of the DTM
        /// </summary>
        public string DtmId { get; private set; }
        private void SetDtmId(string pValue)
        {
            this.DtmId = pValue;
        } // SetDtmId()

        /// <summary>
        /// ProgID of the DTM
        /// </summary>
        public string DtmProgId { get; private set; }
        private void SetDtmProgId(string pValue)
        {
            this.DtmProgId = pValue;
        } // SetDtmProgId()

        /// <summary>
        /// PID of the DTM surrogate process hosting the DTM
        /// </summary>
        public int DtmProcessId { get; private set; }
        private void SetDtmProcessId(int pValue)
        {
            this.DtmProcessId = pValue;
        } // SetDtmProcessId()

        #endregion [Properties]

        #region [Methods]

        /// <summary>
        /// Prepares a running DTM for release, releases it and disposes the wait event.
        /// </summary>
        public void ShutdownDtm()
        {
            // Shutdown is only for leaving a running DTM.
            if (this.Fdt12XDtmObject != null)
            {
                // The wait event is reset before PrepareToRelease, so progress reported during
                // release extends the timeout through OnProgress.
                this.dtmCreationWaitHandle.Reset();
                try
                {
                    // Set before the call so that OnProgress callbacks raised while
                    // PrepareToRelease runs are already honoured.
                    this.isPreparingReleaseOfDtm = true;
                    this.Fdt12XDtmObject.PrepareToRelease();
                }
                catch (Exception ex)
                {
                    // A failing PrepareToRelease is only logged as a low warning; the DTM is still
                    // released on the next line.
                    this.LogEvent(
                                LogEventTypeEnum.WrnLow,
                                string.Format(CultureInfo.InvariantCulture, MelmeNix.DtmRuntime.Fdt1.Properties.Resources.DTMContainerBase345, this.DtmProgId, ex.Message));
                }

                // Runs whether or not PrepareToRelease succeeded, so the COM reference and any
                // surrogate are always dropped once a DTM object exists.
                ReleaseDTMInstance();
            } // if( this.Fdt12XDtmObject != null )

            // Disposal is locked and the field nulled, so a second ShutdownDtm call skips the
            // dispose. After this, OnProgress must not run with isPreparingReleaseOfDtm still
            // true, because the handle is null.
            lock (this.syncObject)
            {
                if (this.dtmCreationWaitHandle != null)
                {
                    this.dtmCreationWaitHandle.Dispose();
                    this.dtmCreationWaitHandle = null;
                }

            }
        }


        /// <summary>
        /// Read information about a DTM.
        /// </summary>
        public string GetDtmInformationXml()
        {
            // Block devices answer through IBtmInformation and other categories through
            // IDtmInformation. A DTM without the matching interface raises an exception instead of
            // returning an empty string.
            if (IsBlockDevice)
            {
                var btmInformation = this.Fdt12XDtmObject as Ralronex.Fdt100.IBtmInformation;
                if (btmInformation == null)
                {
                    throw new ElveLinException(this, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMContainerBase059);
                }

                this.LogEvent(LogEventTypeEnum.Info, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMContainerBase072);
                return btmInformation.GetInformation();
            }
            
            var dtmInformation = this.Fdt12XDtmObject as Ralronex.Fdt100.IDtmInformation;
            if (dtmInformation == null)
            {
                throw new ElveLinException(this, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMContainerBase051);
            }

            this.LogEvent(LogEventTypeEnum.Info, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMContainerBase044);
            return dtmInformation.GetInformation();
        } // GetDtmInformationXml()

        /// <summary>
        /// Loads a DTM
        /// </summary>
        public void StartNewDtm(
                                    ITypeInfoProviderFdt1 pDtmPluginInfo,
                                    bool isMetaAvailable,
            MelmeNix.Runtime.DTMCatalogFoundDtmCreatedEventHandler pFoundDtmCreated = null)
        {
            // A second call on a started container does nothing, so the DTM is not created twice.
            if (this.isDtmCreated == true)
            {
                return;
            }

            try
            {
                // Order matters: the COM object is created, the callback is notified, the object
                // is initialized through its persistence interface, and only then is Environment
                // called.
                this.CreateComObject(pDtmPluginInfo);

                if (pFoundDtmCreated != null)
                {
                    FoundFdt12xDtmCreatedEventArgs foundDtmCreatedArgs = new FoundFdt12xDtmCreatedEventArgs(pDtmPluginInfo.DtmProgId, this.Fdt12XDtmObject, isMetaAvailable);

                    //inform the catalog stuff that created this container about successful DTM creation
                    pFoundDtmCreated(this, foundDtmCreatedArgs);
                }

                //initialize the com object
                this.InitializeDtmObject();

                //call the environment function of the dtm
                this.StartDtm();

                // Set only after every step has succeeded; any exception leaves the flag false.
                this.isDtmCreated = true;
            }
            catch (Exception)
            {
                // Rollback any partial initialization performed so far.
                this.ReleaseDTMInstance();

                // Rethrown with the original stack after the rollback, so the caller still sees
                // the failure.
                throw;
            }
        } // StartNewDtm()

        #region InfoReaderFrame

        /// <summary>
        /// Additional steps before releasing the DTM object
        /// </summary>
        protected override void OnPreparedToRelease()
        {
            // No extra steps are needed for an info-reader container.
            return;
        } // OnPreparedToRelease()

        /// <summary>
        /// Called when the PendingProcessHandler raised an OnProgress event.
        /// </summary>
        protected override void OnProgress(string dtmProgId, string dtmId, short progress, bool isProgressRefreshed)
        {
            // As long as the DTM is in PrepareToRelease state, and reports progress
            // reset the wait event.
            if (this.isPreparingReleaseOfDtm)
            {
                // Each progress report pushes the release timeout further out, so a slow but
                // active DTM is not given up on.
                this.dtmCreationWaitHandle.ResetTimeout();
            }
        }

        #endregion

        #region Auxiliary methods

        /// <summary>
        /// Releases The DTM.
        /// </summary>
        private void ReleaseDTMInstance()
        {
            // Set when any release step throws; the exception itself is dropped so that release
            // never propagates a failure to its callers.
            bool unexpectedDtmEterminationError = false;

            try
            {
                // Cleared first so that a later StartNewDtm is not skipped by its early return,
                // even if a release step below throws.
                this.isDtmCreated = false;

                // The callback synchronizer is dropped before the COM object is released, so the
                // instance keeps no reference to it after release.
                this.fdt1CallbackSynchronizer = null;

                if (this.Fdt12XDtmObject != null)
                {
                    //release DTM

                    ComObjectHelper.ReleaseComObject(this.Fdt12XDtmObject);
                    this.SetFdt12XDtmObject(null);
                }

                // OutOfProcess and SingleInParent shut down and forget the surrogate that
                // CreateComObject created for them. SingleInSelf uses the surrogate passed to the
                // constructor and leaves it running.
                if (this.dtmThreadingModel == DTMThreadingModelEnum.dtmProcessPool || this.dtmThreadingModel == DTMThreadingModelEnum.processPerDtmType)
                {
                    if (this.dtmSurrogateProcess != null)
                    {
                        this.dtmSurrogateProcess.Shutdown(false);
                    }
                    this.dtmSurrogateProcess = null;
                }
            }
            catch (Exception)
            {
                //in a failure case, disable the DTM management
                unexpectedDtmEterminationError = true;
            }

            // The kill is a last resort after a failed release. In-process DTMs are never killed
            // here, since that would end this process.
            if ((unexpectedDtmEterminationError) && (this.dtmThreadingModel == DTMThreadingModelEnum.dtmProcessPool || this.dtmThreadingModel == DTMThreadingModelEnum.processPerDtmType))
            {
                //kill the DTM server if threading model is out-of-process and a failure occurred on DTM release
                try
                {
                    // Runs only when the release path above threw and the DTM is out-of-process.
                    // If the surrogate was never created, DtmProcessId can still be 0, and the
                    // empty catch swallows whatever that lookup or Kill throws.
                    Process.GetProcessById(this.DtmProcessId).Kill();
                }
                catch
                {
                }
            }
        } // ReleaseDTMInstance()

        /// <summary>
        /// This method performs the real start-up of the DTM in case of FDT 1.2.x.
        /// </summary>
        private void StartDtm()
        {
            //create the callback synchronizer object
            this.fdt1CallbackSynchronizer = MelmeNix.Runtime.Utilities.Fdt1.NativeUtilities.CreateDtmCallbackSynchronizerInThread(this);

            //call the environment function of the dtm
            if (this.Fdt12XDtmObject is Ralronex.Fdt100.IDtm2)
            {
                this.LogEvent(LogEventTypeEnum.Info, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine069);

                string environmentInformationXml = MelmeNix.Runtime.Utilities.Fdt1.XmlFunctions.CreateDtmEnvironmentInformationXml(MelmeNix.Runtime.FDTVersion.FdtVersion121);
                // DTMs that implement IDtm2 get Environment2 with an environment description built
                // for FDT 1.2.1. Older DTMs fall back to plain Environment. A false return from
                // either call is treated as a start failure.
                if (((Ralronex.Fdt100.IDtm2)this.Fdt12XDtmObject).Environment2(this.DtmId, this.fdt1CallbackSynchronizer, environmentInformationXml) == false)
                {
                    throw new DTMStartException(this, this.DtmId, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine017);
                }
            }
            else
            {
                // Only the log text differs between block devices and other DTMs; the call made is
                // the same.
                string logMessage = (this.IsBlockDevice == true) ? MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine058 : MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine043;

                this.LogEvent(LogEventTypeEnum.Info, logMessage);

                if (this.Fdt12XDtmObject.Environment(this.DtmId, this.fdt1CallbackSynchronizer) == false)
                {
                    throw new DTMStartException(this, this.DtmId, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine013);
                }
            }
        } // StartDtm()

        /// <summary>
        /// Returns if the DTM is a FDT1.2.x block device.
        /// </summary>
        internal bool IsBlockDevice
        {
            get { return this.dtmCategory == DtmCategory.BlockDevice; }
        } // IsBlockDevice

        /// <summary>
        /// Initializes a new DTM via its persistence interface
        /// </summary>
        private void InitializeDtmObject()
        {
            // IPersistStreamInit is tried before IPersistPropertyBag, so a DTM supporting both is
            // initialized through the stream interface.
            if (this.Fdt12XDtmObject is Ralronex.COMInterop.UCOMIPersistStreamInit)
            {
                // FDT.1.2.x DTM supports IPersistStreamInit interface.
                this.LogEvent(LogEventTypeEnum.Info, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMPersistence022);
                ((Ralronex.COMInterop.UCOMIPersistStreamInit)this.Fdt12XDtmObject).InitNew();
            }
            else if (this.Fdt12XDtmObject is Ralronex.COMInterop.UCOMIPersistPropertyBag)
            {
                // FDT.1.2.x DTM supports IPersistPropertyBag interface.
                this.LogEvent(LogEventTypeEnum.Info, MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMPersistence022);
                ((Ralronex.COMInterop.UCOMIPersistPropertyBag)this.Fdt12XDtmObject).InitNew();
            }
            else
            {
                // The DTM supports no known persistence interface.
                throw new DTMFunctionNotSupportedException(this, System.Guid.Empty.ToString(StringUtil.GuidFormat), MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMPersistence002);
            }
        } // InitializeDtmObject()

        /// <summary>
        /// Creates the DTM by demand
        /// </summary>
        private void CreateComObject(ITypeInfoProviderFdt1 pDtmPluginInfo)
        {
            string progId = pDtmPluginInfo.DtmProgId;
            // The ProgID is stored before creation, so log messages and warnings during a failed
            // start or shutdown can name the DTM.
            this.SetDtmProgId(progId);

            switch (this.dtmThreadingModel)
            {
                // An unknown threading model is treated as in-process.
                default:
                case DTMThreadingModelEnum.sharedThread:
                    {
                        // Create FDT.1.2.x DTM as object within this process.
                        var message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine040 + MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.BlankString + progId;
                        this.LogEvent(LogEventTypeEnum.Info, message);

                        this.SetFdt12XDtmObject((Ralronex.Fdt100.IDtm)MelmeNix.Runtime.Utilities.Fdt1.NativeUtilities.CreateComObjectInThread(progId));
                    }
                    break;
                case DTMThreadingModelEnum.dtmProcessPool:
                case DTMThreadingModelEnum.processPerDtmType:
                    {
                        // Create FDT.1.2.x DTM as object within a different process.
                        var message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine042 + MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.BlankString + progId;
                        this.LogEvent(LogEventTypeEnum.Info, message);

                        //FDT1.2.x
                        IFdt1SurrogateProcessFactory surrogateFactory = this.IocContainer.Resolve<IFdt1SurrogateProcessFactory>(true);
                        // Each container gets a fresh surrogate here. Its PID is recorded before
                        // the instance is created, so a failed release can still kill it.
                        this.dtmSurrogateProcess = surrogateFactory.CreateFdt1Surrogate();
                        this.SetDtmProcessId(this.dtmSurrogateProcess.SurrogateController.ProcessId);
                        this.SetFdt12XDtmObject((Ralronex.Fdt100.IDtm)this.dtmSurrogateProcess.SurrogateController.CreateDtmInstance(progId));
                    }
                    break;
                case DTMThreadingModelEnum.sharedProcess:
                    {
                        // Create FDT.1.2.x DTM as object within the given surrogate process.
                        var message = MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.DTMStateMachine070 + MelmeNix.DtmRuntime.Fdt1.Resources.DtmContainerResources.BlankString + progId;
                        this.LogEvent(LogEventTypeEnum.Info, message);

                        // SingleInSelf relies on the surrogate given to the constructor; a null
                        // process here fails with an exception caught by StartNewDtm.
                        this.SetDtmProcessId(this.dtmSurrogateProcess.SurrogateController.ProcessId);
                        this.SetFdt12XDtmObject((Ralronex.Fdt100.IDtm)this.dtmSurrogateProcess.SurrogateController.CreateDtmInstance(progId));
                    }
                    break;
            }
        } // CreateComObject()

        #endregion Auxiliary methods


        #endregion [Methods]

        #region [Member Variables]

        /// <summary>
        /// used to synchronize the access to changeable parts of this instance
        /// </summary>
        private object syncObject;

        /// <summary>
        /// Category of this DTM
        /// </summary>
        private DtmCategory dtmCategory;

        /// <summary>
        /// Holds the DTM surrogate process that hosts the DTM COM server
        /// </summary>
        private MelmeNix.DtmRuntime.Surrogate.IFdt1SurrogateProcess dtmSurrogateProcess;

        /// <summary>
        /// Threading model of the DTM.
        /// </summary>
        private DTMThreadingModelEnum dtmThreadingModel;

        /// <summary>
        /// Wait event used while the DTM is being released.
        /// </summary>
        private MelmeNix.Runtime.Utilities.DynamicWaitEvent.WaitEventBase dtmCreationWaitHandle;

        #region [Flags]

        /// <summary>
        /// Flag that indicates that the DTM is being prepared for release.
        /// </summary>
        private bool isPreparingReleaseOfDtm;

        /// <summary>
        /// Flag that indicate that the DTM is created and ready for communication.
        /// </summary>
        private bool isDtmCreated;

        #endregion [Flags]

        /// <summary>
        /// This is the callback synchronizer object, passed in the 'Environment' function.
        /// </summary>
        private IFdtContainer fdt1CallbackSynchronizer;

        #endregion [Member Variables]
    }        // Class: InfoReaderDtmContainer
}        // Namespace: MelmeNix.DtmRuntime.Fdt1.Registration
