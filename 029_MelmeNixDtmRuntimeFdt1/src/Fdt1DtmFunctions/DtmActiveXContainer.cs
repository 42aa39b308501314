/*
 * Hosts the ActiveX user interface of a DTM or channel and manages it from loading to teardown.
 * StartActiveXControl moves onto the parent window's thread when needed. It then loads the control
 * through an ActiveX host, wraps it in an IFdtUiWrapper chosen by whether a channel object was
 * given, initializes it and reports the UI as opened. Closing goes through CloseRequestCore, which
 * asks the wrapper to prepare for release and then waits on the base class wait event.
 * ReleaseResources posts the COM teardown to the registered synchronization context, if there is
 * one. The parent IEnvironmentWindow stored at start is shared by focus, modal display, close
 * requests and teardown.
 */
using System;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using Interop.NativeUtilities;
using MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts;
using MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers;
using MelmeNix.DtmRuntime.Fdt1.Extensions;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Extensions;
using MelmeNix.Runtime.Utilities;
using Ralronex.Fdt100;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions
{
    internal sealed class DtmActiveXContainer : DtmGuiContainerBase, IEnvironmentWindowCallbackFdt1
    {
        /// <summary>
        /// True when no channel object was passed in; CreateFdtUiObjectWrapper then builds the
        /// type-manager wrapper instead of the channel wrapper.
        /// </summary>
        private readonly bool _hasChannel;

        // contains the user interface (activex) interface of a fdt100 component
        private object _mUserInterface;

        // object wrapper, which is accessing the user interface via specific interfaces
        private IFdtUiWrapper _mUserInterfaceObjectWrapper;

        // callback for the user interface
        private IEnvironmentWindow _mUserInterfaceParent;
        private IFdtChannel _fdt20Dtm;
        private readonly IFdt1SurrogateController _surrogateController;
        /// <summary>
        /// Set from isTypeManager; when true the caller's invokeId is kept and LoadActiveXControl
        /// skips the wrapper's Init call.
        /// </summary>
        private readonly bool _isInvokeIdDefined;
        private IActiveXHost _activeXHost;
        /// <summary>
        /// Holds the result of the last PrepareToRelease; once true, later close requests skip the
        /// UI step and only remove this container from the open list.
        /// </summary>
        private bool _hasUserInterfaceRequestedClosing;

        public DtmActiveXContainer(DtmFunctions dtmContainer, IDtm dtm, ITypeInfoProvider typeInfoProvider, int dtmId, bool isTypeManager, string invokeId, IFdtChannel fdt20Dtm = null)
            : base(dtmContainer, dtm, typeInfoProvider, dtmId)
        {
            _fdt20Dtm = fdt20Dtm;
            _hasChannel = _fdt20Dtm == null;
            _isInvokeIdDefined = isTypeManager;
            _surrogateController = dtmContainer.SurrogateController;
            // Without a defined invoke id, each container gets a fresh GUID string as its own id.
            InvokeId = _isInvokeIdDefined ? invokeId : Guid.NewGuid().ToString();
        }

        public bool HasActiveXControl
        {
            get
            {
                // True only after LoadProgID has stored a control, and false again once
                // CloseWindowAndReleaseResources clears it.
                return _mUserInterface != null;
            }
        }

        #region [ Public Methods ]

        /// <summary>
        /// Closes on the calling thread whatever the UI type, unlike the two-argument overload.
        /// </summary>
        public void CloseRequest(bool forceClose)
        {
            CloseRequestCore(forceClose, true);
        }

        public void CloseRequest(bool forceClose, bool closeUi)
        {
            if (IsControlExisting(_mUserInterface))
            {
                // BeginInvoke runs CloseRequestCore on a thread-pool thread and returns at once,
                // so the caller does not block through WaitForEnd.
                new Action<bool, bool>(CloseRequestCore).BeginInvoke(forceClose, closeUi, null, null);
            }
            else
            {
                CloseRequestCore(forceClose, closeUi);
            }
        }

        public void StartActiveXControl(string progID, string dialogName, IEnvironmentWindow parent, bool showModal)
        {
            LogEvent(LogEventTypeEnum.Information, string.Format(CultureInfo.InvariantCulture, Resources.DtmContainerResources.DTMActiveXContainer003, progID));
            // Stored before loading, because LoadProgID hands this parent to the ActiveX host
            // factory.
            _mUserInterfaceParent = parent;

            var parentWindow = parent as Control;
            // Only a parent that is a Control can be marshaled; any other parent type loads on the
            // calling thread.
            if (parentWindow != null && parentWindow.InvokeRequired)
            {
                // We need to transfer the call to the correct thread
                // because Form.Show d'not allow a different thread
                // to create controls in the window thread.
                parentWindow.Invoke(new Action(() => LoadActiveXControl(progID, dialogName, showModal)));
            }
            else
            {
                LoadActiveXControl(progID, dialogName, showModal);
            }
        }

        public void ShowModal()
        {
            var userInterfaceParent = _mUserInterfaceParent as IEnvironmentDialog;
            if (userInterfaceParent == null)
            {
                return;
            }
            // The async dialog variant returns at once, so the close is signaled through the
            // callback and awaited here.
            if (_mUserInterfaceParent is IEnvironmentDialogAsync)
            {
                using (var showDialogEvent = new ManualResetEvent(false))
                {
                    Action dialogClosedAction = delegate { showDialogEvent.Set(); };
                    ((IEnvironmentDialogAsync)_mUserInterfaceParent).ShowModalAsync(dialogClosedAction);

                    // Wait until the dialog has been closed
                    while (!showDialogEvent.WaitOne(1))
                    {
                        // Each 1 ms wait that times out pumps pending window messages, keeping
                        // this thread responsive until the callback sets the event.
                        Utility.HandleWindowsMessages();
                    }
                    showDialogEvent.Close();
                }
            }
            else
            {
                userInterfaceParent.ShowModal();
            }
            ComObjectHelper.ReleaseComObject(userInterfaceParent);
        }

        public bool OnDtmCloseRequest()
        {
            // Forwards the DTM's close request to the parent window and returns its answer.
            return _mUserInterfaceParent.OnDtmCloseRequest();
        }

        #endregion [ Public Methods ]

        #region [ IDisposable Members ]

        protected override void ReleaseResources()
        {
            // When the DTM is use the CmRepository (e.g. the datatype dialog) the CloseWindow method is called
            // via the main thread and not this GUI thread. To guarantee that all COM calls are executed on the same thread,
            // we have to call the close operation on the communication thread.

            Action asyncAction = CloseWindowAndReleaseResources;
            // Passing false means that when no context is registered the result is null, and
            // teardown then runs inline on the calling thread.
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>(false);
            if (synchronizationContext != null)
            {
                synchronizationContext.Post(asyncAction);
            }
            else
            {
                asyncAction();
            }
        }

        /// <summary>
        /// Tears down in a fixed order: the host first, then the control's COM reference and its
        /// wrapper, then the parent window, and last the channel reference.
        /// </summary>
        protected void CloseWindowAndReleaseResources()
        {
            if (_activeXHost != null)
            {
                _activeXHost.Dispose();
                _activeXHost = null;
            }
            if (_mUserInterface != null)
            {
                ComObjectHelper.ReleaseComObject(_mUserInterface);
                _mUserInterface = null;
                // The wrapper works on the same control, so it is dropped with it, and
                // HasActiveXControl turns false.
                _mUserInterfaceObjectWrapper = null;
                LogEvent(LogEventTypeEnum.Information, Resources.DtmContainerResources.DTMActiveXContainer001);
            }
            if (_mUserInterfaceParent != null)
            {
                LogEvent(LogEventTypeEnum.Information, Resources.DtmContainerResources.DTMActiveXContainer002);
                try
                {
                    _mUserInterfaceParent.CloseWindow();
                }
                catch (Exception closeException)
                {
                    LogEvent(LogEventTypeEnum.Warning, Resources.DtmContainerResources.DTMActiveXContainer015);
                    LogEvent(LogEventTypeEnum.Error, closeException.Message, closeException);
                }
                finally
                {
                    // Runs even when CloseWindow throws, so a failed close still releases and
                    // clears the parent reference.
                    ComObjectHelper.ReleaseComObject(_mUserInterfaceParent);
                    _mUserInterfaceParent = null;
                }
            }
            _fdt20Dtm = null;
        }

        protected override void Dispose(bool userCodeRequestsDispose)
        {
            // The lock and the IsDisposed check make a second or concurrent Dispose return without
            // running the base disposal again.
            lock (this)
            {
                if (IsDisposed)
                {
                    return;
                }
                base.Dispose(userCodeRequestsDispose);
            }
        }

        #endregion [ IDisposable Members ]

        #region [ IEnvironmentWindowCallback Members ]

        public override void RequestFocus()
        {
            // Bug961214 & Bug960875: Invoke doesn't work
            var synchronizationContext = IocContainer.Resolve<ISynchronizationContext>(false);
            // With no context, or when already on the context's thread, focus is requested
            // directly; otherwise the request is posted.
            if (synchronizationContext == null || synchronizationContext.HasAccess)
            {
                RequestFocusNonStatic();
            }
            else
            {
                synchronizationContext.Post(RequestFocusNonStatic);
            }
        }

        #endregion [ IEnvironmentWindowCallback Members ]

        #region [ Private Methods ]

        private void RequestFocusNonStatic()
        {
            // The parent is null before StartActiveXControl and after teardown, and the request is
            // then dropped.
            if (_mUserInterfaceParent != null)
            {
                _mUserInterfaceParent.RequestFocus();
            }
        }

        private void LoadActiveXControl(string progID, string dialogName, bool showModal)
        {
            // The order matters: the wrapper needs the loaded control, Init needs the wrapper, and
            // OnDtmUiOpened is reached only if all earlier steps returned without an exception.
            LoadProgID(progID, showModal);
            CreateFdtUiObjectWrapper();

            if (!_isInvokeIdDefined)
            {
                InitDtmUserInterface(dialogName);
            }

            DtmContainer.OnDtmUiOpened(InvokeId);
        }

        private void LoadProgID(string progID, bool showModal)
        {
            var activeXHostFactory = new ActiveXHostFactory(this);
            // The host is built with the stored parent window and with the surrogate controller
            // taken from the DtmFunctions container.
            _activeXHost = activeXHostFactory.CreateActiveXHost(DtmId, _mUserInterfaceParent, _surrogateController);
            _mUserInterface = _activeXHost.LoadActiveXControl(progID, showModal);
        }

        private void CreateFdtUiObjectWrapper()
        {
            var fdtUiWrapperFactory = new FdtUiWrapperFactory(this);

            // _hasChannel true (no channel given) selects the type-manager wrapper; otherwise the
            // channel wrapper is built for _fdt20Dtm.
            _mUserInterfaceObjectWrapper = _hasChannel 
                                            ? fdtUiWrapperFactory.CreateTypeManagerUiWrapper(DtmContainer, _mUserInterface)
                                            : fdtUiWrapperFactory.CreateChannelUiWrapper(DtmId, _fdt20Dtm, _mUserInterface);
        }

        private T InvokeWithMessageLoop<T>(Func<T> scenario)
        {
            // A UI that is not a WinForms control runs the scenario directly on this thread.
            if (!IsControlExisting(_mUserInterface))
            {
                return scenario();
            }

            // Only use the "special" scenario if the ui is an winforms control,
            // otherwise we won't get a positive result - deadlock.
            return MelmeNix.Runtime.Utilities.DynamicWaitEvent.InvokeWithMessageLoop(scenario);
        }

        private bool IsControlExisting(object obj)
        {
            return obj is Control;
        }

        /// <summary>
        /// Example: a first call with closeUi true gets true from PrepareToRelease, sets the flag
        /// and waits until OnApplicationClosed sets the event; a later call with closeUi true is
        /// turned into false and only removes the container from the open list.
        /// </summary>
        private void CloseRequestCore(bool forceClose, bool closeUi)
        {
            // Does nothing when no control is loaded or the container was already disposed.
            if (_mUserInterface == null || IsDisposed)
            {
                return;
            }

            if (_hasUserInterfaceRequestedClosing)
            {
                // If the UI asked for closing, we are sure that the GUI can be disposed.
                closeUi = false;
            }

            LogEvent(LogEventTypeEnum.Information, Resources.DtmContainerResources.DTMActiveXContainer012);

            if (closeUi)
            {
                // The wait event is created before PrepareToRelease, so a close signal that
                // arrives through OnApplicationClosed during that call finds the event and sets
                // it.
                MakeWaitHandle();

                var result = _mUserInterfaceObjectWrapper.PrepareToRelease();

                _hasUserInterfaceRequestedClosing = result;

                // A refused release throws before any waiting unless forced; a forced close logs a
                // warning and waits anyway.
                if (!result)
                {
                    if (!forceClose)
                    {
                        throw new DTMActiveXDisposeException(this, DtmId, Resources.DtmContainerResources.DTMActiveXContainer016);
                    }
                    LogEvent(LogEventTypeEnum.Warning, Resources.DtmContainerResources.DTMActiveXContainer015);
                }

                // Waits in 100 ms steps; the number of steps is the int dtmId given to the base
                // constructor divided by 100, so 5000 gives 50 steps, about 5 s. Steps are not
                // counted while a user dialog is open, and OnProgress starts the count over. On
                // timeout a forced close logs a warning and removes this container; otherwise
                // RuntimeFrameException is thrown.
                WaitForEnd(forceClose);
            }

            // With closeUi true the container stays in the list here; WaitForEnd removes it only
            // after a forced timeout.
            if (!closeUi)
            {
                // Now we are informed that the UI is closed.
                // Delete the object from the open UserInterfaceList List of the FdtFunctions Class
                DtmContainer.RemoveUserInterfaceContainerFromList(this);
            }
        }

        private void InitDtmUserInterface(string dialogName)
        {
            // The wrapper returns its failure as an exception object instead of throwing it, and
            // the object is thrown here on the caller's thread once the message-loop invocation
            // has finished.
            var result = InvokeWithMessageLoop(() => _mUserInterfaceObjectWrapper.Init(InvokeId, dialogName));

            if (result != null)
            {
                throw result;
            }
        }

        #endregion [ Private Methods ]
    }
}
