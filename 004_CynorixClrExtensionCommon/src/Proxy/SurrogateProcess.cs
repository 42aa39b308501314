/*
 * Starts a separate surrogate executable on demand and hands this process proxies for the DTM,
 * info-builder, UI and static-function objects created inside it. Each load call takes
 * _shutdownSyncLock and goes through CheckStartSurrogate. That call launches the process, connects
 * an ObjectManagerServiceChannel and builds the ManagedObjectTable, which maps each returned
 * ObjectReference to a local proxy. Local objects handed to the surrogate, such as close handlers
 * and UI status, are registered in the same table, and calls coming back through
 * IGenericInvocation are forwarded to it. A timer closes the whole connection once the table holds
 * no objects, and the next load call starts a fresh surrogate.
 */
namespace Fdt.ClrExtension.Common.Proxy
{
    using ObjectManagement;
    using ObjectManagement.Interfaces;
    using RemoteProxies = ObjectManagement.RemoteProxies;
    using System;
    using System.Diagnostics;
    using System.Globalization;
    using System.Runtime.InteropServices;
    using System.Threading;

    internal class SurrogateProcess : IGenericInvocation, IDisposable
    {
        private readonly string _surrogateProcessPath;
        private readonly string _interactionManagerConfiguration;
        /// <summary>
        /// Null whenever no surrogate is running. StartSurrogate creates it right after Connect and
        /// CloseSurrogate disposes it, and the idle timer and CloseSurrogate both test it for null.
        /// </summary>
        private ManagedObjectTable _managedObjectTable;
        /// <summary>
        /// Null means not connected. CheckStartSurrogate starts a surrogate on that condition, and
        /// Disconnect sets the field back to null.
        /// </summary>
        private ObjectManagerServiceChannel _surrogateManager;
        /// <summary>
        /// Named semaphore whose name carries the connection id; Disconnect releases and closes it.
        /// </summary>
        private Semaphore _shutdownSignal;
        /// <summary>
        /// Idle check created in StartSurrogate; CloseSurrogate stops and disposes it before the
        /// table.
        /// </summary>
        private Timer _shutdownTimer;
        /// <summary>
        /// Serialises start, shutdown and the load calls. CheckStartSurrogate takes it again from
        /// inside the load methods, which the re-entrant lock statement allows.
        /// </summary>
        private readonly object _shutdownSyncLock = new object();
        /// <summary>
        /// Culture last set by ChangeCulture, or the thread's UI culture at construction. Connect
        /// pushes it to every newly started surrogate, so a restart after an idle shutdown keeps
        /// it.
        /// </summary>
        private CultureInfo _currentCulture;
        private readonly string _appDomainExtensionConfiguration;

        public SurrogateProcess(string surrogateProcessPath, string interactionManagerConfiguration, string appDomainExtensionConfiguration)
        {
            _surrogateProcessPath = surrogateProcessPath;
            _interactionManagerConfiguration = interactionManagerConfiguration;
            _currentCulture = Thread.CurrentThread.CurrentUICulture;
            _appDomainExtensionConfiguration = appDomainExtensionConfiguration;
        }

        /// <summary>
        /// Gets or sets the manager the started surrogate process is registered with.
        /// </summary>
        public IChildProcessManager ChildProcessManager { get; set; }

        /// <summary>
        /// Starts the surrogate if needed, has it load the DTM and wraps the returned reference.
        /// GetOrAddRemoteObject gives back the existing proxy when the same reference was seen
        /// before. Holding the lock keeps the idle timer from closing the surrogate between start
        /// and registration.
        /// </summary>
        public Dtm.IDtm LoadDtm(ref string dtmRootPath, Dtm.DynamicClassReference dtmRef)
        {
            lock (_shutdownSyncLock)
            {
                this.CheckStartSurrogate();

                // Query use the cross-AppDomain connection to create remote object.
                Common.Messages.ObjectReference source = _surrogateManager.LoadDtm(ref dtmRootPath, dtmRef);

                // Add the object to local/remote table, using the same ObjReference
                object remote = _managedObjectTable.GetOrAddRemoteObject(source);

                return ((Dtm.IDtm)(remote));
            }
        }

        /// <summary>
        /// Same start, remote create and proxy lookup sequence as LoadDtm, here for an info
        /// builder.
        /// </summary>
        public Dtm.IDtmInfoBuilder CreateDtmInfoBuilder(ref string dtmRootPath, Dtm.DynamicClassReference dtmInfoRef)
        {
            lock (_shutdownSyncLock)
            {
                this.CheckStartSurrogate();

                // Query use the cross-AppDomain connection to create remote object.
                Common.Messages.ObjectReference source = _surrogateManager.LoadDtmInfoBuilder(ref dtmRootPath, dtmInfoRef);

                // Add the object to local/remote table, using the same ObjReference
                object remote = _managedObjectTable.GetOrAddRemoteObject(source);

                return ((Dtm.IDtmInfoBuilder)(remote));
            }
        }

        /// <summary>
        /// Same sequence as LoadDtm; the assembly and UI function descriptions go to the surrogate
        /// unchanged.
        /// </summary>
        public Dtm.Ui.IDtmUiFunction LoadDtmUi(
            ref string dtmRootPath, 
            Deployment.AssemblyInfo assemblyInfo,
            Deployment.UiFunctionInfo uiFunctionInfo)
        {
            lock (_shutdownSyncLock)
            {
                this.CheckStartSurrogate();

                // Query use the cross-AppDomain connection to create remote object.
                Common.Messages.ObjectReference source = _surrogateManager.LoadDtmUi(ref dtmRootPath, assemblyInfo, uiFunctionInfo);

                // Add the object to local/remote table, using the same ObjReference
                object remote = _managedObjectTable.GetOrAddRemoteObject(source);

                return (Dtm.Ui.IDtmUiFunction)remote;
            }
        }

        /// <summary>
        /// Same sequence as LoadDtm, producing a proxy for a static function.
        /// </summary>
        public Dtm.Functions.IStaticFunction LoadStaticFunction(ref string dtmRootPath, Dtm.DynamicClassReference staticFunctionRef)
        {
            lock (_shutdownSyncLock)
            {
                this.CheckStartSurrogate();

                // Query use the cross-AppDomain connection to create remote object.
                Common.Messages.ObjectReference source = _surrogateManager.LoadStaticFunction(ref dtmRootPath, staticFunctionRef);

                // Add the object to local/remote table, using the same ObjReference
                object remote = _managedObjectTable.GetOrAddRemoteObject(source);

                return (Dtm.Functions.IStaticFunction)remote;
            }
        }

        /// <summary>
        /// Throws InvalidOperationException when no surrogate is connected, instead of starting
        /// one. The UI function passed in must already be a proxy for an object inside a running
        /// surrogate.
        /// </summary>
        public HostWindowReference CreateHostWindow(HostWindowConfiguration hostWindowConfiguration, HostWindowCloseRequest closeRequestHandler, Dtm.Ui.IDtmUiFunction dtmUiFunction, IUiStatusFacade uiStatus)
        {
            // Only a proxy carries the ObjectReference the surrogate needs to find its own UI
            // function object.
            RemoteProxies.RemoteProxyBase dtmUiFunctionRemoteProxy = dtmUiFunction as RemoteProxies.RemoteProxyBase;
            if (dtmUiFunctionRemoteProxy == null)
            {
                throw new ArgumentException("The UI Function should be a Remote Proxy here.", "dtmUiFunction");
            }

            if (_surrogateManager == null)
            {
                throw new InvalidOperationException();
            }

            CheckStartSurrogate();

            Common.Messages.ObjectReference remoteUiStatus = null;

            if (uiStatus != null)
            {
                RemoteProxies.RemoteProxyBase remoteUiStatusRemoteProxy = uiStatus as RemoteProxies.RemoteProxyBase;
                // A status object that is itself a proxy is sent back by its existing reference. A
                // local one is registered in the table so the surrogate can call it. A null
                // uiStatus travels as a null reference.
                remoteUiStatus = (remoteUiStatusRemoteProxy != null) ? remoteUiStatusRemoteProxy.ObjectReference : _managedObjectTable.AddLocalObject<IUiStatusFacade>(uiStatus);
            }

            // The close handler stays in this process; the surrogate reaches it through its table
            // entry.
            Common.Messages.ObjectReference remoteCloseRequestHandler = _managedObjectTable.AddLocalObject<HostWindowCloseRequest>(closeRequestHandler);

            return _surrogateManager.CreateHostWindow(hostWindowConfiguration, remoteCloseRequestHandler, dtmUiFunctionRemoteProxy.ObjectReference, remoteUiStatus);
        }

        public void ShowHostWindow(HostWindowReference hostWindowReference)
        {
            this.CheckStartSurrogate();

            // The surrogate returns a window handle or IntPtr.Zero; with zero, nothing is brought
            // to the front.
            IntPtr hWnd = _surrogateManager.ShowHostWindow(hostWindowReference);

            if (hWnd != IntPtr.Zero)
            {
                IntPtr hWndTop;

                // Walks up the parent chain until GetParent returns zero, leaving hWnd on the
                // topmost ancestor. For example, a child inside a frame inside a top-level window
                // takes two steps to reach the top-level window, which is then raised.
                do
                {
                    hWndTop = NativeMethods.GetParent(hWnd);

                    if (hWndTop != IntPtr.Zero)
                    {
                        hWnd = hWndTop;
                    }
                }
                while (hWndTop != IntPtr.Zero);

                NativeMethods.BringWindowToTop(hWnd);
            }
        }

        public void CloseDtmUserInterface(HostWindowReference hostWindowReference)
        {
            if (_surrogateManager == null)
            {
                throw new InvalidOperationException();
            }

            CheckStartSurrogate();

            _surrogateManager.CloseDtmUserInterface(hostWindowReference);
        }

        /// <summary>
        /// Stores the culture even while disconnected so the next Connect applies it; a connected
        /// surrogate gets it at once.
        /// </summary>
        public void ChangeCulture(CultureInfo culture)
        {
            _currentCulture = culture;

            if (_surrogateManager != null)
            {
                _surrogateManager.ChangeCulture(culture);
            }            
        }

        /// <summary>
        /// Used by UiFunction.Show. Returns the native handle of the client window that the
        /// surrogate creates for the given UI function reference.
        /// </summary>
        public IntPtr CreateClientWindow(Common.Messages.ObjectReference dtmUiFunctionRef)
        {
            if (_surrogateManager == null)
            {
                throw new InvalidOperationException();
            }

            this.CheckStartSurrogate();

            return _surrogateManager.CreateClientWindow(dtmUiFunctionRef);
        }

        /// <summary>
        /// Calls arriving from the surrogate for objects registered with AddLocalObject are
        /// dispatched through the table's local invocation. Both members need _managedObjectTable
        /// to be set.
        /// </summary>
        void IGenericInvocation.InvokeDispose(Common.Messages.ObjectReference target)
        {
            _managedObjectTable.LocalInvocation.InvokeDispose(target);
        }

        Common.Messages.InvokeResult IGenericInvocation.InvokeMethod(Common.Messages.ObjectReference target, Common.Messages.MethodReference method, System.Collections.Generic.IEnumerable<Common.Messages.ParameterCarrier> parameterEnvelopes)
        {
            return _managedObjectTable.LocalInvocation.InvokeMethod(target, method, parameterEnvelopes);
        }

        /// <summary>
        /// Runs under the lock, so it cannot overlap the idle-timer shutdown; the null checks in
        /// CloseSurrogate and Disconnect make a second close do nothing.
        /// </summary>
        public void Dispose()
        {
            lock (_shutdownSyncLock)
            {
                CloseSurrogate();
            }
        }

        /// <summary>
        /// Launches the surrogate, waits on the started semaphore, then opens the channel named by
        /// the same GUID. Both semaphores start at count 0 with maximum 1, so a wait passes only
        /// after a release. The channel is created only after that wait, and Initialize and
        /// ChangeCulture run on the connected channel.
        /// </summary>
        private void Connect()
        {
            // The "D" format gives a hyphenated GUID without braces. It becomes the suffix of both
            // semaphore names, the first command-line argument and the channel id.
            string id = Guid.NewGuid().ToString("D");

            // The parent process will wait until the surrogate process is ready to run.
            // Once it is, the parent process release the semaphore, to signal the child process 
            // not to execute shutdown and close all the remoting object.
            _shutdownSignal = new Semaphore(0, 1, "ShutdownSurrogateProcess_" + id);

            // The wait below has no timeout, so Connect, and the lock held by its callers, stays
            // blocked until this semaphore is released.
            using (Semaphore startedSignal = new Semaphore(0, 1, "SurrogateProcessStarted_" + id))
            {
                string uiLocale = Thread.CurrentThread.CurrentUICulture.Name;

                // An empty culture name means the invariant culture. It is replaced by the
                // invariant culture's two-letter name so the space-separated argument list keeps
                // three non-empty entries.
                if (String.IsNullOrEmpty(uiLocale))
                {
                    uiLocale = System.Globalization.CultureInfo.InvariantCulture.TwoLetterISOLanguageName;
                }

                string dpiAwareness = GetDpiAwareness();

                // Start the surrogate process.
                ProcessStartInfo psi = new ProcessStartInfo(
                    _surrogateProcessPath, 
                    String.Format(CultureInfo.InvariantCulture, "{0} {1} {2}", id, uiLocale, dpiAwareness));

                Process surrogate = Process.Start(psi);
                // The started process is handed to the manager, when one is set, before the wait
                // for the started signal.
                if (ChildProcessManager != null)
                {
                    ChildProcessManager.RegisterChildProcess(surrogate);
                }

                // Wait until the surrogate process has been started.
                startedSignal.WaitOne();
            }

            // This means we are connected with object manager server.
            _surrogateManager = new ObjectManagerServiceChannel(id, this);

            // After the connection opens, Initialize passes both configuration strings and the
            // stored culture is reapplied.
            _surrogateManager.Connect();

            _surrogateManager.Initialize(this._interactionManagerConfiguration, _appDomainExtensionConfiguration);
            _surrogateManager.ChangeCulture(_currentCulture);
        }

        /// <summary>
        /// Does nothing when not connected. The channel is disconnected, then the shutdown
        /// semaphore is released and closed, then the channel is disposed. Nulling
        /// _surrogateManager is what makes CheckStartSurrogate start a new surrogate next time.
        /// </summary>
        private void Disconnect()
        {
            if (_surrogateManager != null)
            {
                _surrogateManager.Disconnect();

                // Unregister the system level interprocess synchronization.
                _shutdownSignal.Release(1);

                // Unitialize the shutdown signal.
                _shutdownSignal.Close();
                _shutdownSignal = null;

                // Destory the channel.
                _surrogateManager.Dispose();
                _surrogateManager = null;
            }
        }

        /// <summary>
        /// Connect must come first because the table is built on the connected channel. The timer
        /// first fires after 20000 ms and then every 10000 ms, so an unused surrogate lives at
        /// least about 20 seconds.
        /// </summary>
        private void StartSurrogate()
        {
            // Connect to surrogate process, and init it.
            Connect();

            // Create the local node of remote object.
            _managedObjectTable = new ManagedObjectTable(_surrogateManager);

            // Delay the first callback 20 seconds, then check every 10 seconds
            _shutdownTimer = new Timer(this.ShutdownTimerCallback, null, 20000, 10000);
        }

        private void CloseSurrogate()
        {
            // The timer and the table are created together in StartSurrogate, so one null test
            // covers both.
            if (_managedObjectTable != null)
            {
                // The timer is stopped before it is disposed, so no further callback runs against
                // the table being torn down.
                _shutdownTimer.Change(Timeout.Infinite, Timeout.Infinite);
                _shutdownTimer.Dispose();
                _shutdownTimer = null;

                // Dispose the local node.
                _managedObjectTable.Dispose();
                _managedObjectTable = null;
            }

            Disconnect();
        }

        /// <summary>
        /// Starts a surrogate only when _surrogateManager is null; callers that already hold the
        /// lock re-enter it.
        /// </summary>
        private void CheckStartSurrogate()
        {
            lock (_shutdownSyncLock)
            {
                if (_surrogateManager == null)
                {
                    StartSurrogate();
                }
            }
        }

        /// <summary>
        /// Runs on a thread-pool thread and closes the surrogate only when a table exists and
        /// HasObjects is false, so outstanding objects keep it alive. Once HasObjects turns false,
        /// the next tick, at most 10 seconds later, shuts it down.
        /// </summary>
        private void ShutdownTimerCallback(object state)
        {
            lock (_shutdownSyncLock)
            {
                if ((_managedObjectTable != null) &&
                    (!_managedObjectTable.HasObjects))
                {
                   CloseSurrogate();
                }
            }
        }

        /// <summary>
        /// Maps the OS version and this process's DPI mode to the text passed to the surrogate as
        /// its third argument. Versions 6.0 and 6.1 use only IsProcessDPIAware. Version 6.2 and
        /// later try the per-process awareness query first and fall back to IsProcessDPIAware when
        /// it fails. A major version below 6, or an awareness value outside the three cases, yields
        /// "NotDpiAware".
        /// </summary>
        private static string GetDpiAwareness()
        {
	        // https://docs.microsoft.com/en-us/windows/desktop/HiDPI/high-dpi-desktop-application-development-on-windows
	        var version = Environment.OSVersion.Version;
	        // Example: version 6.1 takes this branch; 6.2 or 10.0 takes the next one.
	        if (version.Major == 6 && version.Minor < 2)
	        {
	            // [Pre Win8]
		        // in this version we don't have per monitor DPI mode
		        // our app can be DPI aware or system DPI aware
		        bool isDPIAware = NativeMethods.IsProcessDPIAware();
		        if (isDPIAware)
			        return "IsDpiAware";
		        return "NotDpiAware";
	        }
	        else if (version.Major == 6 && version.Minor >= 2 || version.Major > 6)
	        {
	            // [Win8+]
		        NativeMethods.ProcessDpiAwareness awareness;
		        bool gotAwareness = NativeMethods.SafeGetProcessDpiAwareness(out awareness);
		        if (!gotAwareness)
		        {
			        // something went wrong! - maybe offical API function not present
			        // or this process is not running in a DPI mode
			        // ==> fall back to old API function
			        bool isDPIAware = NativeMethods.IsProcessDPIAware();
			        if (isDPIAware)
				        return "IsDpiAware";
			        return "NotDpiAware";
		        }

		        switch (awareness)
		        {
			        case NativeMethods.ProcessDpiAwareness.DpiUnaware:
				        return "DpiUnaware";

			        case NativeMethods.ProcessDpiAwareness.SystemDpiAware:
				        return "SystemDpiAware";

			        case NativeMethods.ProcessDpiAwareness.PerMonitorDpiAware:
				        return "PerMonitorDpiAware";
		        }

	        }

	        return "NotDpiAware";
        }
    }
}
