/*
 * Starts a WPF process that hosts a surrogate server. Main requires exactly three arguments
 * (server id, UI culture name and DPI mode), applies the DPI mode and runs the app with explicit
 * shutdown. On startup the GUI thread installs a Win32 synchronization context, sets the UI
 * culture and launches a background server thread. That thread builds the surrogate manager,
 * service host and object table, starts the server and releases a named "started" semaphore. It
 * then blocks until a named shutdown semaphore is signalled or the client disconnects, and finally
 * posts Shutdown back to the GUI thread.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Threading;
using System.Windows;
using Fdt.ClrExtension.Common.ObjectManagement;
using Fdt.ClrExtension.Common.Surrogate;

namespace Fdt.ClrExtension.Common.HostProcess
{
    /// <summary>
    /// Interaction logic for App.xaml
    /// </summary>
    public sealed partial class App
    {
        private class StartServerThreadState
        {
            public string ServerId { get; set; }
            public Thread MainGuiThread { get; set; }
        }

        private const int MinWorkingThreads = 2;
        private const int MinCompletionPortThreads = 2;
        /// <summary>
        /// Set on the GUI thread before the server thread starts, then copied onto that thread so
        /// both threads use the same UI culture.
        /// </summary>
        internal CultureInfo CurrentUiCulture;
        /// <summary>
        /// Set when the client disconnects; WaitForShutdown waits on it alongside the named
        /// shutdown semaphore.
        /// </summary>
        ManualResetEvent _internalShutdownSignal;
        /// <summary>
        /// Installed in HandleStartup; StartServer uses it to run Shutdown on the GUI thread.
        /// </summary>
        internal static ISynchronizationContext SynchronizationContext;

        [STAThread]
        public static void Main(string[] args)
        {
            // With any other argument count Main returns without starting the application.
            if (args == null || args.Length != 3)
                return;
            SetDpiAwareness(args[2]);

            // With OnExplicitShutdown the app keeps running without open windows until StartServer
            // posts Shutdown.
            var application = new App
                                  {
                                      ShutdownMode = ShutdownMode.OnExplicitShutdown
                                  };
            application.InitializeComponent();
            application.Run();
        }

        private void HandleStartup(object sender, StartupEventArgs args)
        {
            var commandLineArgument = args.Args;
            InitThreadPool();

            // Create and initialize sync-context for the internal worker process's GUI-Thread
            var syncContext = new Win32SynchronizationContext();
            syncContext.Init();
            SynchronizationContext = syncContext;

            _internalShutdownSignal = new ManualResetEvent(false);

            // If the argument equals the invariant culture's two-letter name ("iv"), the invariant
            // culture (empty name) is used; otherwise the argument must be a valid culture name,
            // or the constructor throws.
            CurrentUiCulture = commandLineArgument[1].Equals(CultureInfo.InvariantCulture.TwoLetterISOLanguageName)
                                   ? new CultureInfo(string.Empty)
                                   : new CultureInfo(commandLineArgument[1]);
            Thread.CurrentThread.CurrentUICulture = CurrentUiCulture;
            var parameters = new StartServerThreadState
                {
                    ServerId = commandLineArgument[0],
                    MainGuiThread = Thread.CurrentThread
                };
            var parameterizedThreadStart = new ParameterizedThreadStart(StartServer);
            // As a background thread, it does not keep the process alive by itself.
            var startServerThread = new Thread(parameterizedThreadStart)
                {
                    Name = "CLR Extension Server Thread",
                    IsBackground = true
                };
            startServerThread.Start(parameters);            
        }

        private static void SetDpiAwareness(string commandLineArg)
        {
            // Values other than these four leave the process's DPI awareness unchanged.
            switch (commandLineArg)
            {
                case "IsDpiAware":
                    NativeMethods.SetProcessDPIAware();
                    break;
                case "DpiUnaware":
                    NativeMethods.SetProcessDpiAwareness(NativeMethods.ProcessDpiAwareness.DpiUnaware);
                    break;
                case "SystemDpiAware":
                    NativeMethods.SetProcessDpiAwareness(NativeMethods.ProcessDpiAwareness.SystemDpiAware);
                    break;
                case "PerMonitorDpiAware":
                    NativeMethods.SetProcessDpiAwareness(NativeMethods.ProcessDpiAwareness.PerMonitorDpiAware);
                    break;
            }
        }

        private static void InitThreadPool()
        {
            // Raises the pool minimum to two worker and two I/O completion threads.
            ThreadPool.SetMinThreads(MinWorkingThreads, MinCompletionPortThreads);
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes")]
        private void StartServer(object state)
        {
            var args = (StartServerThreadState) state;
            Thread.CurrentThread.CurrentUICulture = CurrentUiCulture;
            // Disposal runs inner to outer: object table, then StopServer, then the service host,
            // then the surrogate manager.
            using(var surrogateManager = new SurrogateManager(args.MainGuiThread))
            {
                   using(var surrogateManagerServiceHost = new SurrogateManagerServiceHost(surrogateManager))
                {
                    try
                    {
                        using (var objectTable = new ManagedObjectTable(surrogateManagerServiceHost))
                        {
                            surrogateManager.Setup(surrogateManagerServiceHost, objectTable);
                            // A client disconnect sets the internal signal, which ends
                            // WaitForShutdown.
                            surrogateManagerServiceHost.ClientDisconnected += () => _internalShutdownSignal.Set();
                            var serverId = args.ServerId;
                            surrogateManagerServiceHost.StartServer(serverId);
                            // The started semaphore is released only after StartServer returns, so
                            // whoever waits on it is released once the server is running.
                            NotifySurrogateProcessStarted(serverId);
                            WaitForShutdown(serverId);
                        }
                        surrogateManagerServiceHost.StopServer();
                    }
                    catch (Exception)
                    {
                        // On any exception during setup or serving, the server is still stopped,
                        // and the process still shuts down through the Post below.
                        surrogateManagerServiceHost.StopServer();
                    }
                }
            }
            // Shutdown must run on the GUI thread, so it is posted through the synchronization
            // context set in HandleStartup.
            SynchronizationContext.Post(Shutdown);
        }

        private static void NotifySurrogateProcessStarted(string serverId)
        {
            // OpenExisting throws if no semaphore with this name exists yet, so the process that
            // started this one must have created it.
            using (var surrogateProcessStartedEvent = Semaphore.OpenExisting("SurrogateProcessStarted_" + serverId))
            {
                surrogateProcessStartedEvent.Release();
            }
        }

        private void WaitForShutdown(string serverId)
        {
            using (var internalServerId = Semaphore.OpenExisting("ShutdownSurrogateProcess_" + serverId))
            {
                try
                {
                    // Returns as soon as either the named shutdown semaphore or the internal
                    // disconnect signal is signalled.
                    WaitHandle.WaitAny(new WaitHandle[] { internalServerId, _internalShutdownSignal });
                    ConsoleWindow.WriteLine(HostProcess.Resources.ReceiveShutdownSignal);
                }
                catch (AbandonedMutexException)
                {
                    ConsoleWindow.WriteLine(HostProcess.Resources.ShutdownAbandoned);
                }
            }
        }
    }
}
