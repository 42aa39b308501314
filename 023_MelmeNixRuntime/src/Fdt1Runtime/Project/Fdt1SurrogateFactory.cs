using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Utilities;
using Interop.NativeUtilities;
using MelmeNix.Runtime.Fdt1Runtime.PlatformDependent;

namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
    /// <summary>
    /// The FDT1 surrogate factory implementation. Creates a new surrogate process and initializes the COM objects within the server for the default COM wrappers assembly as well for custom COM wrappers.
    /// </summary>
    internal class Fdt1SurrogateFactory : BaseAspects, IFdt1SurrogateFactory
    {
        /// <summary>
        /// List of processes created by the factory.
        /// </summary>
        private readonly List<Fdt1SurrogateProcessWrapper> _runningProcesses;

        /// <summary>
        /// Lock object to sync access to _runningProcesses and _registeredPrivateInterfaces.
        /// </summary>
        private readonly object _runningProcessesLock;

        /// <summary>
        /// A list of registered private interface GUIDs.
        /// </summary>
        private readonly List<Guid> _registeredPrivateInterfaces;

        internal Fdt1SurrogateFactory(BaseAspects baseAspects)
            : base(baseAspects)
        {
            _runningProcesses = new List<Fdt1SurrogateProcessWrapper>();
            _runningProcessesLock = new object();

            _registeredPrivateInterfaces = new List<Guid>();
        }

        /// <summary>
        /// Start the 32-bit FDT 1.4 server process with COM server implementation, create the controller object in the server, and wrap the controller with a C# object with interface IFdt1SurrogateController.
        /// </summary>
        /// <returns>Instance of the remote object.</returns>
        public Fdt1SurrogateProcessWrapper CreateFdt1Surrogate()
        {
            Process process = null;

            try
            {
                // A relative path in the setting is resolved against this assembly's folder, not
                // the working directory. Example: "Fdt1Surrogate.exe" becomes "<assembly
                // folder>\Fdt1Surrogate.exe".
                string server = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"Server\"]", "Fdt1Surrogate.exe");

                TraceLine("Got server path from config file: '{0}'", server);

                if (!Path.IsPathRooted(server))
                {
                    string runtimeDirectory = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                    if (runtimeDirectory == null)
                        throw new Fdt1SurrogatException(string.Format("Build full path of the FDT1 surrogate failed, could not get folder of the runtime frame assembly's path: {0}.", Assembly.GetExecutingAssembly().Location));

                    server = Path.Combine(runtimeDirectory, server);
                }
                TraceLine("Server path after validating whether path is rooted: '{0}'", server);

                if (!File.Exists(server))
                {
                    TraceLine("The file '{0}' does not exist. Specify the correct file name in the RuntimeFrame configuration.", server);
                    throw new Fdt1SurrogatException(String.Format(CultureInfo.InvariantCulture, "The file {0} does not exist. Specify the correct file name in the RuntimeFrame configuration.", server));
                }

                // Create a GUID for the controller object in server
                var clsid = Guid.NewGuid();
                // The "B" format puts the GUID in braces, and this exact string must match what
                // the server uses for the event name and the registration.
                string clsidStr = clsid.ToString("B");
                TraceLine("Created a new GUID: '{0}'", clsidStr);

                // Passes the frame's process id to the server on its command line.
                int pid = Process.GetCurrentProcess().Id;

                string strWait = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"ActivateCoWait\"]", "false");
                bool bActivateCoWait;
                if (!bool.TryParse(strWait, out bActivateCoWait))
                    bActivateCoWait = false;
                string activateWaitStr = bActivateCoWait ? " /activateCoWait" : string.Empty;

                string dpiAwareness = GetDpiAwareness();

                bool bLaunchDebugger = Settings.GetSetting("configuration/appSettings/debug/add[@key = \"LaunchDebuggerForFdt1SurrogateProcess\"]", false);
                string launchDebuggerStr = bLaunchDebugger ? " /launchDebugger" : string.Empty;

                string callbackThreadingModelStr = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"CallbackThreadingModel\"]", string.Empty);
                // The /cba switch is appended only when the setting is non-empty.
                string callbackThreadingModel = string.IsNullOrEmpty(callbackThreadingModelStr) ? string.Empty : " /cba:" + callbackThreadingModelStr;
                // Example: "/clsid:{guid} /pid:1234 /dpi:SystemDpiAware /activateCoWait" when only
                // ActivateCoWait is true.
                string commandLine = string.Format(CultureInfo.InvariantCulture, "/clsid:{0} /pid:{1} /dpi:{2}{3}{4}{5}",
                    clsidStr, pid, dpiAwareness, activateWaitStr, launchDebuggerStr, callbackThreadingModel);
                // The frame's own arguments, skipping the executable name, are forwarded to the
                // server; each is trimmed and quoted if it contains a space.
                commandLine = Environment.GetCommandLineArgs().Skip(1).Aggregate(commandLine,
                    (current, arg) => current + (string.Format(CultureInfo.InvariantCulture, " {0}", arg.Trim().Contains(" ") ? string.Format(CultureInfo.InvariantCulture, "\"{0}\"", arg.Trim()) : arg.Trim())));

                TraceLine("Created a command line with the new GUID: '{0}'.", commandLine);
                // The event is created before the process starts so a signal from a fast server
                // cannot be missed.
                var newProcessSignal = new EventWaitHandle(false, EventResetMode.ManualReset, clsidStr);
                var sinfo = new ProcessStartInfo(server, commandLine) { UseShellExecute = true, CreateNoWindow = true };
                TraceLine("Created a new ProcessStartInfo with server path and command line.");

                process = Process.Start(sinfo);
                TraceLine("Started the process with the new ProcessStartInfo.");

                // An unparsable value falls back to 10000 ms.
                string strTimeout = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"StartUpWait\"]", "10000");
                int timeout;
                if (!int.TryParse(strTimeout, out timeout))
                    timeout = 10000;
                // With the debugger switch on, the start-up wait becomes int.MaxValue ms.
                if (bLaunchDebugger) // if we want to wait for a debugger to attach, we must wait forever
                    timeout = int.MaxValue;

                TraceLine("Wait for the started process to set the signal. Timeout={0} ms.", timeout);

                // An early exit is caught here with its exit code, before waiting on the process
                // handle.
                if (process.HasExited)
                {
                    TraceLine("Could not start process {0}. The server process has immediately exited with code {1}.", server, process.ExitCode);
                    throw new Fdt1SurrogatException(String.Format(CultureInfo.InvariantCulture, "Could not start process {0}.\nThe server process has immediately exited with code {1}", server, process.ExitCode));
                }

                // Waiting on the process handle alongside the event means a crash during start-up
                // ends the wait at once instead of after the timeout. Index 0 is the ready signal
                // and index 1 is process exit.
                var hWaitHandles = new WaitHandle[] { newProcessSignal, new ProcessWaitHandle(process.Handle) };
                int index = WaitHandle.WaitAny(hWaitHandles, timeout);

                if (index == WaitHandle.WaitTimeout) // signal could not be set in time
                {
                    TraceLine("Timeout on start the process {0}.", server);
                    throw new Fdt1SurrogatException(String.Format(CultureInfo.InvariantCulture, "Timeout on start the process {0}.", server));
                }

                // The process is re-checked even after index 0, so a server that signalled and
                // then died is still rejected.
                if (index == 1 || process.HasExited)
                {
                    TraceLine("Could not start process {0}. The server process has exited with code 0x{1:x8} before initialized.", server, process.ExitCode);
                    throw new Fdt1SurrogatException(String.Format(CultureInfo.InvariantCulture, "Could not start process {0}.\nThe server process has exited with code 0x{1:x8} before initialized.", server, process.ExitCode));
                }

                TraceLine("Process has been started, now try to get it from registry and cast to interface '{0}'.", typeof(IFdt1SurrogateController).Name);

                // The surrogate process has its controller object available with the clsid GUID as a key.
                var surrogateController = PlatformDependent.NativeUtilities.CreateFdt1SurrogateController(clsidStr);

                if (surrogateController == null)
                {
                    TraceLine("Failed to cast controller object in server to {0}.", typeof(IFdt1SurrogateController).Name);
                    throw new Fdt1SurrogatException(String.Format(CultureInfo.InvariantCulture, "Failed to create the controller object in server {0}.", server));
                }

                string frameProgId = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"FrameCustomWrapperProgId\"]", string.Empty);
                string dtmProgId = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"DtmCustomWrapperProgId\"]", string.Empty);
                string dtmUiProgId = Settings.GetSetting("configuration/appSettings/settings/fdt1Surrogate/add[@key = \"DtmUiCustomWrapperProgId\"]", string.Empty);

                TraceLine("Controller object in server is casted to surrogate interface, calling init...");

                // initialize server
                surrogateController.Init(frameProgId, dtmProgId, dtmUiProgId);

                // register private interfaces in server
                lock (_runningProcessesLock)
                {
                    foreach (var iid in _registeredPrivateInterfaces)
                        surrogateController.RegisterPrivateInterface(iid);
                }

                TraceLine("Surrogate is initialized.");

                var processWrapper = new Fdt1SurrogateProcessWrapper(surrogateController, process);

                // The wrapper is tracked before the Exited handler is attached, so the handler can
                // always find it to remove.
                lock (_runningProcessesLock)
                {
                    _runningProcesses.Add(processWrapper);
                }

                // Without EnableRaisingEvents the Exited event never fires and the list is never
                // cleaned up.
                process.EnableRaisingEvents = true;
                process.Exited += HandleSurrogateProcessExitedEvent;

                return (processWrapper);
            }
            catch (Exception exc)
            {
                // Any failure kills a still-running server so no orphaned surrogate is left; the
                // original exception is kept as the inner exception.
                if (process != null && !process.HasExited)
                    process.Kill();

                TraceLine("Failed to create the controller object, got {0} with message: {1}", exc.GetType().Name, exc.Message);

                throw new Fdt1SurrogatException("Failed to create the controller object, see inner exception for details.", exc);
            }
        }

        /// <summary>
        /// Register a private interface IID with the factory, so that it will be registered in all surrogate processes afterwards, or right away if this method is called while surrogates are already running. Registration is required to enable cross-process marshaling (workaround for pia).
        /// </summary>
        /// <param name="iid">Interface ID for pia.</param>
        public void RegisterPrivateInterface(Guid iid)
        {
            // When surrogates are already running (e.g. in shared process and shared thread model), we need to register in all running surrogates,
            // to support cross-process and cross-thread marshaling.
            List<Fdt1SurrogateProcessWrapper> processes;
            lock (_runningProcessesLock)
            {
                // Duplicate IIDs are ignored.
                if (_registeredPrivateInterfaces.Contains(iid)) // no need to register again
                    return;

                // The list is copied under the lock so remote calls are made without holding it,
                // letting the Exited handler remove entries meanwhile.
                processes = new List<Fdt1SurrogateProcessWrapper>(_runningProcesses);
            }
            foreach (var wrapper in processes)
            {
                var controller = wrapper.SurrogateController;
                if (controller != null)
                {
                    try
                    {
                        // (When unregister is used) surrogateProcess might already be exiting or exited, so COM object is gone.
                        controller.RegisterPrivateInterface(iid);
                    }
                    catch (InvalidComObjectException)
                    {
                    }
                }
            }

            // The IID is added after the broadcast, so a surrogate starting in between may miss
            // it. A concurrent call with the same IID adds it once.
            lock (_runningProcessesLock)
            {
                if (!_registeredPrivateInterfaces.Contains(iid))
                    _registeredPrivateInterfaces.Add(iid);
            }
        }

        private static void TraceLine(string format, params object[] args)
        {
            string str = string.Format(CultureInfo.InvariantCulture, format, args);
            Trace.WriteLine(str);
        }

        protected void HandleSurrogateProcessExitedEvent(object sender, EventArgs e)
        {
            var exitedProcess = sender as Process;
            if (exitedProcess == null)
                return;

            // Unsubscribing first keeps the handler from keeping the Process alive.
            exitedProcess.Exited -= HandleSurrogateProcessExitedEvent;

            // clean-up list of running processes
            lock (_runningProcessesLock)
            {
                // Matching is by process id because the wrapper holds its own reference to the
                // Process object.
                var wrapper = _runningProcesses.FirstOrDefault(p => p.SurrogateProcess.Id == exitedProcess.Id);
                if (wrapper != null)
                    _runningProcesses.Remove(wrapper);
            }

            // the surrogate might exit normally if there are no dtms in use
            if (exitedProcess.ExitCode == 0)
                return;

            string errorMessage = RuntimeFrameResources.UnexpectedExitOfFdt1SurrogateProcess;
            LogEvent(LogEventTypeEnum.error, errorMessage);
        }

        /// <summary>
        /// Provide the string value of the DPI awareness configuration of the frame process.
        /// </summary>
        /// <returns>One of 'DpiUnaware', 'SystemDpiAware', 'PerMonitorDpiAware', 'IsDpiAware' or 'NotDpiAware'.</returns>
        /// <remarks>For Windows 8+, call the native API to get process DPI awareness;
        /// For Windows earlier than 8, or if that call fails, call the native API to get if the current process is DPI aware, 
        /// and return the string 'IsDpiAware' or 'NotDpiAware'.
        /// Note that the returned string is dependant on implementation of the corresponding surrogate.</remarks>
        private static string GetDpiAwareness()
        {
            Version ver = Environment.OSVersion.Version;
            // Version 6.2 is Windows 8, so any 6.x below that uses the older IsProcessDPIAware
            // check. Example: 6.1 gives IsDpiAware or NotDpiAware.
            if (ver.Major == 6 && ver.Minor < 2) // windows earlier than win 8
            {
                bool isDpiAware = NativeMethods.IsProcessDPIAware();
                if (isDpiAware)
                    return "IsDpiAware";

                return "NotDpiAware";
            }
            if ((ver.Major == 6 && ver.Minor >= 2) || ver.Major > 6) // windows 8 and greater
            {
                NativeMethods.ProcessDpiAwareness dpiAwareness;
                bool isSuccess = NativeMethods.SafeGetProcessDpiAwareness(out dpiAwareness);
                if (!isSuccess) // unexpectedly failed
                {
                    bool isDpiAware = NativeMethods.IsProcessDPIAware();
                    if (isDpiAware)
                        return "IsDpiAware";

                    return "NotDpiAware";
                }

                // A value not handled here falls through to the final NotDpiAware.
                switch (dpiAwareness)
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

    /// <summary>
    /// Represents a wait handle which can be used to wait for a process shutdown.
    /// </summary>
    internal class ProcessWaitHandle : WaitHandle
    {
        public ProcessWaitHandle(IntPtr processHandle)
        {
            // ownsHandle is false, so disposing this wait handle leaves the Process object's
            // handle open.
            SafeWaitHandle = new Microsoft.Win32.SafeHandles.SafeWaitHandle(processHandle, false);
        }
    }

    /// <summary>
    /// Wrapper for surrogate process and controller.
    /// </summary>
    internal class Fdt1SurrogateProcessWrapper
    {
        internal Fdt1SurrogateProcessWrapper(IFdt1SurrogateController surrogateController, Process surrogateProcess)
        {
            SurrogateController = surrogateController;
            SurrogateProcess = surrogateProcess;
        }

        internal Process SurrogateProcess { get; set; }

        internal IFdt1SurrogateController SurrogateController { get; set; }

        /// <summary>
        /// Clears the controller before the final release so no other caller can use the released
        /// object.
        /// </summary>
        internal void Shutdown(bool waitAsync = false)
        {
            // Final-release the remote object, so that the server process can exit
            IFdt1SurrogateController surrogateController = SurrogateController;
            Process process = SurrogateProcess;
            SurrogateController = null;
            // Final release drops all references to the remote controller, which lets the server
            // shut itself down.
            ComObjectHelper.FinalReleaseComObject(surrogateController);

            WaitCallback shutdown = delegate
            {
                if (process != null)
                {
                    // Waits up to 60 seconds for the server to exit on its own, then kills it.
                    process.WaitForExit(60000);
                    if (!process.HasExited)
                        process.Kill();
                }
            };

            // Asynchronous mode returns at once and runs the wait on the thread pool; otherwise
            // the caller can block for up to 60 seconds.
            if (waitAsync)
            {
                // wait for surrogate in separate thread to allow shutdown of dtms and frame to continue
                ThreadPool.QueueUserWorkItem(shutdown);
            }
            else
            {
                shutdown(null);
            }
        }
    }
}
