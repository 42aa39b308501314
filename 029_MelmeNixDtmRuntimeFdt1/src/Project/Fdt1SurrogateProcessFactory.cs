using MelmeNix.DtmRuntime.Surrogate;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities.Fdt1;
using MelmeNix.Runtime.Utilities.Native;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using Interop.NativeUtilities;
using MelmeNix.DtmRuntime.Fdt1.Resources;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// This class provides methods to create or get a FDT 1 surrogate process (XSRG).
    /// </summary>
    internal class Fdt1SurrogateProcessFactory : BaseAspectsFdt1, IFdt1SurrogateProcessFactory, IFdt1PrivateInterfaceRegister
    {
        #region private fields

        /// <summary>
        /// The surrogate process wrappers of the created surrogates.
        /// </summary>
        private readonly List<Fdt1SurrogateProcessWrapper> _surrogateProcessWrappers;
        /// <summary>
        /// Guards the wrapper list and the private interface replay against concurrent surrogate
        /// starts and exit events.
        /// </summary>
        private readonly object _lockObject;
        private readonly List<Guid> _registeredPrivateInterfaces;

        #endregion

        #region internal methods and properties

        /// <summary>
        /// Initializes a new instance of the <see cref="Fdt1SurrogateProcessFactory"/> class.
        /// </summary>
        /// <param name="aspects">The session's aspects collection.</param>
        internal Fdt1SurrogateProcessFactory(IBaseAspects aspects) : base(aspects)
        {
            this._surrogateProcessWrappers = new List<Fdt1SurrogateProcessWrapper>();
            this._lockObject = new object();
            this._registeredPrivateInterfaces = new List<Guid>();
        }

        #endregion

        #region public methods

        /// <summary>        
        /// Creates a new surrogate process of the type of the given device type info and the given verion.
        /// </summary>        
        /// <returns>The surrogate process wrapper.</returns>
        public IFdt1SurrogateProcess CreateFdt1Surrogate()
        {
            Process process = null;
            try
            {
                string pathOfSurrogateProcess = this.Settings.GetSetting(SettingConstants.SettingFdt1SurrogatePath, SettingConstants.ValueDefaultFdt1SurrogatePath);
                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_DefinedPath, pathOfSurrogateProcess);

                // resolve relative path based on installation directory of current application
                if (!Path.IsPathRooted(pathOfSurrogateProcess))
                {
                    string currentAssemblyLocationPath = Assembly.GetExecutingAssembly().Location;
                    string currentDirectoryName = Path.GetDirectoryName(currentAssemblyLocationPath);
                    if (currentDirectoryName == null)
                    {
                        throw new Fdt1SurrogatException(string.Format(RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogatePathIsNotValidTemplate, currentAssemblyLocationPath));
                    }

                    // A relative surrogate path is resolved against the directory of this
                    // assembly, not the current working directory.
                    pathOfSurrogateProcess = Path.Combine(currentDirectoryName, pathOfSurrogateProcess);
                }

                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_PathToUse, pathOfSurrogateProcess);

                if (!File.Exists(pathOfSurrogateProcess))
                {
                    FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateOfTypeCanNotBeFound, pathOfSurrogateProcess);
                    throw new Fdt1SurrogatException(string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateOfTypeNotFound, pathOfSurrogateProcess));
                }

                //generate nativeSurrogateControllerID
                var newGuid = Guid.NewGuid();
                var nativeSurrogateControllerId = newGuid.ToString("B");
                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_NativeSurrogateWasInstantiated, nativeSurrogateControllerId);
                // myProcessId
                int processId = Process.GetCurrentProcess().Id;
                string extraParameters;
                // A setting that is not a valid boolean counts as false, so the surrogate starts
                // without high integrity.
                if (!bool.TryParse(this.Settings.GetSetting(SettingConstants.SettingHighIntegrity, SettingConstants.ValueDefaultHighIntegrity), out var highIntegrity))
                {
                    highIntegrity = false;
                }                    

                extraParameters = highIntegrity ? CommandLineConstants.StartAsHighIntegrityProcess : string.Empty;
                
                string dpiAwarenessSetting = GetDpiAwareness();
                string useBtm = this.Settings.GetSetting(SettingConstants.SettingBTM, false) ? CommandLineConstants.UseBtmAdmin : string.Empty;
                string startServer = this.Settings.GetSetting(SettingConstants.SettingStartFDTMfg, false) ? CommandLineConstants.StartServer : string.Empty;
                string runAsDLL = this.Settings.GetSetting(SettingConstants.SettingRunAsDLL, false) ? CommandLineConstants.RunAsDLL : string.Empty;
                string bitSettingAsPowerOfTwo = this.Settings.GetSetting(SettingConstants.SettingBitSetting, string.Empty);

                // The bit setting is appended only when configured, directly after its command
                // line prefix.
                string bitSettingToUse = string.IsNullOrEmpty(bitSettingAsPowerOfTwo) ? string.Empty : CommandLineConstants.SurrogateProcessBitSetting + bitSettingAsPowerOfTwo;

                string parameter = string.Format(CultureInfo.InvariantCulture, "-nativeSurrogateControllerID:{0} -parentproc:{1} -dpiawareness:{2} {3} {4} {5} {6}", nativeSurrogateControllerId, processId, dpiAwarenessSetting, extraParameters, useBtm, startServer, runAsDLL + bitSettingToUse);

                string[] commandLineArgs = Environment.GetCommandLineArgs();
                if (commandLineArgs.Length > 1)
                {
                    // Index 0 is the executable path, so only the real arguments are forwarded to
                    // the surrogate.
                    for (int i = 1; i < commandLineArgs.Length; i++)
                    {
                        string commandLineArg = commandLineArgs[i].Trim();

                        // encase commandLineArg if required
                        if (commandLineArg.Contains(CommandLineConstants.EscapedSpaceCharacter))
                        {
                            commandLineArg = string.Format(CultureInfo.InvariantCulture, CommandLineConstants.EncaseInParenthesisFormatString, commandLineArg);
                        }

                        parameter += string.Format(CultureInfo.InvariantCulture, CommandLineConstants.StandardFormatString, commandLineArg);
                    }
                }

                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ParametersUsedForSurrogate, parameter);
                
                // A synchronization object that will be triggered when the surrogate has been initialized to instanciate the surrogate controller.
                EventWaitHandle waitHandler = new EventWaitHandle(false, EventResetMode.ManualReset, nativeSurrogateControllerId);

                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_StartingProcess);                

                process = this.StartChildProcess(pathOfSurrogateProcess, parameter, true);
                
                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ProcessStarted);

                // An unparsable timeout setting falls back to 10000 ms.
                if (!int.TryParse(this.Settings.GetSetting(SettingConstants.SettingSurrogateHostTimeOut, SettingConstants.ValueDefaultSurrogateHostTimeout), out int timeout))
                {
                    timeout = 10000;
                }

                //If high integrity, use infinite timeout
                if (highIntegrity)
                {
                    // int.MaxValue ms is not Infinite but amounts to waiting roughly 24.8 days.
                    timeout = int.MaxValue;
                }

                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateTimeoutSet, timeout);

                if (process.HasExited)
                {
                    FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessTerminated, pathOfSurrogateProcess, process.ExitCode);
                    throw new Fdt1SurrogatException(string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessTerminatedExceptionTemplate,  pathOfSurrogateProcess, process.ExitCode));
                }

                // Waiting on the process handle as well as the event lets an early exit end the
                // wait instead of running into the timeout.
                int eventTriggered = WaitHandle.WaitAny(new WaitHandle[] { waitHandler, new ProcessWaitHandle(process.Handle) }, timeout);
                if (eventTriggered == WaitHandle.WaitTimeout)
                {
                    FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_WaitingForSurrogateProcessOperationTimedOut, pathOfSurrogateProcess);
                    throw new Fdt1SurrogatException(string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_WaitingForSurrogateProcessOperationTimedOut, pathOfSurrogateProcess));
                }

                // Index 1 is the process handle, meaning the process exited before signalling
                // readiness.
                if (eventTriggered == 1 || process.HasExited)
                {
                    FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessOperationFailed, pathOfSurrogateProcess, process.ExitCode);
                    throw new Fdt1SurrogatException(string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessIsTryingToExit, pathOfSurrogateProcess, process.ExitCode));
                }

                // get the NativeSurrogateController
                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_CallingCreateFdt1SurrogateControllerTwoStepInit, typeof(IFdt1SurrogateController).Name);
                IFdt1SurrogateController surrogateController = NativeUtilities.CreateFdt1SurrogateController(nativeSurrogateControllerId);

                if (surrogateController == null)
                {
                    FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_FailedToGetNativeTypeSurrogateController, typeof(IFdt1SurrogateController).Name);
                    throw new Fdt1SurrogatException(string.Format(CultureInfo.InvariantCulture, RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_FailedToGetNativeTypeSurrogateController, pathOfSurrogateProcess));
                }

                // call init() of the NativeSurrogateController
                string browserPolicySettings = this.Settings.GetSetting(SettingConstants.SettingBrowserPolicySettings, string.Empty);
                string caCertFile = this.Settings.GetSetting(SettingConstants.SettingCACertFile, string.Empty);
                string crlFile = this.Settings.GetSetting(SettingConstants.SettingCRLFile, string.Empty);
                
                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_CallingInit_);
                surrogateController.Init(browserPolicySettings, caCertFile, crlFile);

                lock (this._lockObject)
                {
                    // Interfaces registered before this surrogate existed are replayed so every
                    // surrogate knows the same set.
                    foreach (var privateInterfaceId in this._registeredPrivateInterfaces)
                    {
                        surrogateController.RegisterPrivateInterface(privateInterfaceId);
                    }
                }

                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_SurrogateProcessWrapperWasInstantiated);
                var surrogateProcessWrapper = new Fdt1SurrogateProcessWrapper(surrogateController, process);

                lock (this._lockObject)
                {
                    this._surrogateProcessWrappers.Add(surrogateProcessWrapper);
                }

                // The exit handler is attached only after the wrapper is in the list, so the
                // handler can find it and remove it.
                process.EnableRaisingEvents = true;
                process.Exited += HandleSurrogateProcessExitedEvent;                

                return surrogateProcessWrapper;
            }
            catch (Exception ex)
            {
                // Any startup failure kills a still running surrogate and wraps the error, so no
                // half started process stays behind.
                if (process != null && !process.HasExited)
                {
                    process.Kill();
                }

                FormatString(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ExceptionDuringStartupOfSurrogateProcess, ex.GetType().Name, ex.Message);

                throw new Fdt1SurrogatException(Resources.RuntimeFrameResources.Fdt1SurrogateProcessFactory_CreateFdt1Surrogate_ExceptionDuringStartupOfSurrogateProcess, ex);
            }
        }

        /// <summary>
        /// Registers the specified private interface.
        /// </summary>
        /// <param name="interfaceId">The interface ID that represents the interface to register.</param>
        public void RegisterPrivateInterface(Guid interfaceId)
        {
            List<Fdt1SurrogateProcessWrapper> surrogateProcessWrappers;
            
            lock (this._lockObject)
            {
                if (this._registeredPrivateInterfaces.Contains(interfaceId))
                {
                    return;
                }

                // A copy is taken so the COM calls below run without holding the lock.
                surrogateProcessWrappers = new List<Fdt1SurrogateProcessWrapper>(this._surrogateProcessWrappers);
            }

            // dispatch it properly to all surrogates
            foreach (var surrogateProcessWrapper in surrogateProcessWrappers)
            {
                var surrogateController = surrogateProcessWrapper.SurrogateController;
                if (surrogateController == null)
                {
                    continue;
                }
                try
                {
                    surrogateController.RegisterPrivateInterface(interfaceId);
                }
                catch (InvalidComObjectException)
                {
                    // e.g. there is no underlying RCW for this RuntimeCallableWrapper
                    // => ignore interface for this surrogate
                }
            }

            // The ID is recorded only after dispatch, so surrogates created from now on get it
            // through the replay in CreateFdt1Surrogate. The check and the Add run under the lock
            // of that replay; a concurrent call with the same ID adds it once.
            lock (this._lockObject)
            {
                if (!this._registeredPrivateInterfaces.Contains(interfaceId))
                {
                    this._registeredPrivateInterfaces.Add(interfaceId);
                }
            }
        }

        #endregion

        #region protected and private

        /// <summary>
        /// Formats the string.
        /// </summary>
        /// <param name="formatString">The format string.</param>
        /// <param name="args">The arguments.</param>
        private static void FormatString(string formatString, params object[] args)
        {
            Debug.WriteLine(string.Format(CultureInfo.InvariantCulture, formatString, args));
        }

        /// <summary>
        /// Handles the surrogate process exited event.
        /// </summary>
        /// <param name="sender">The sender.</param>
        /// <param name="e">The <see cref="System.EventArgs" /> instance containing the event data.</param>
        protected void HandleSurrogateProcessExitedEvent(object sender, EventArgs e)
        {
            Process process = sender as Process;
            if (process == null)
            {
                return;
            }

            // The handler detaches itself so the same process cannot be handled twice.
            process.Exited -= HandleSurrogateProcessExitedEvent;

            lock (this._lockObject)
            {
                // The wrapper is matched by process ID and removed under the lock shared with the
                // start path.
                var surrogateProcessWrapper = this._surrogateProcessWrappers.FirstOrDefault(x => x.SurrogateProcess.Id == process.Id);
                if (surrogateProcessWrapper != null)
                {
                    this._surrogateProcessWrappers.Remove(surrogateProcessWrapper);
                }
            }

            // Only a nonzero exit code is logged as an unexpected surrogate exit.
            if (process.ExitCode != 0)
            {
                string message = Resources.RuntimeFrameResources.UnexpectedExitOfFdt1SurrogateProcess;
                this.LogEvent(LogEventTypeEnum.Warning, message);
            }
        }

        #endregion

        #region private method (helper methods)

        /// <summary>
        /// Gets the current process's DPI awareness based on the following logic:
        ///  1) use the de-facto standard user32.dll/IsProcessDPIAware on Windows Vista and Windows 7
        ///   returns DPIAwarenessSettingProcessDPIAware if IsProcessDPIAware() returns true 
        ///   otherwise returns DPIAwarenessSettingProcessDPIUnaware
        ///  2) use the new shcore.dll/GetProcessDpiAwareness on Windows 8+
        ///   if API call succeeds, returns DPIAwarenessSettingProcessPerMonitorDPIAware for ProcessPerMonitorDpiAware, DPIAwarenessSettingProcessDPIAware for ProcessSystemDpiAware, DPIAwarenessSettingProcessDPIUnaware for ProcessDpiUnaware
        ///   else if API call fails
        ///      if IsProcessDPIAware returns true, return DPIAwarenessSettingProcessDPIAware
        ///      else return DPIAwarenessSettingProcessDPIUnaware.        
        /// </summary>
        /// <returns>Gets the current process's DPI awareness setting for the surrogate command line.</returns>
        private static string GetDpiAwareness()
        {
            Version os = Environment.OSVersion.Version;
            // Version 6.0 and 6.1 are Vista and 7, where only system DPI awareness can be queried.
            if ((os.Major == 6 && os.Minor < 2)) 
            {                
                if (User32.IsProcessDPIAware()) // Windows Vista and 7 don't support multiple DPI awareness, so we must return only System DPI aware or not DPI aware
                {
                    return CommandLineConstants.SurrogateDpiAwareSystemDpi;
                }
                
                return CommandLineConstants.SurrogateDpiAwareNotDpiAware;
            }
            
            if ((os.Major == 6 && os.Minor >= 2) || (os.Major > 6))
            {
                Runtime.Utilities.Native.ProcessDpiAwareness dpiAwareness;
                
                // If the query fails on newer systems the older system-wide check decides instead.
                if (!Shcore.SafeGetProcessDpiAwareness(out dpiAwareness))
                {
                    if (User32.IsProcessDPIAware())
                    {
                        return CommandLineConstants.SurrogateDpiAwareSystemDpi;
                    }
                    
                    return CommandLineConstants.SurrogateDpiAwareNotDpiAware;
                }
                
                // use an explicit switch so that we can be sure if someone adds more FDT XSD schema enums,
                // so that we don't return unknown values to MelmeNix surrogate process code but mapping explicitly
                switch (dpiAwareness)
                {
                    case Runtime.Utilities.Native.ProcessDpiAwareness.ProcessDpiUnaware:
                        return CommandLineConstants.SurrogateDpiAwareNotDpiAware;
                    
                    case Runtime.Utilities.Native.ProcessDpiAwareness.ProcessSystemDpiAware:
                        return CommandLineConstants.SurrogateDpiAwareSystemDpi;
                    
                    case Runtime.Utilities.Native.ProcessDpiAwareness.ProcessPerMonitorDpiAware:
                        return CommandLineConstants.SurrogateDpiAwarePerMonitor;
                }
            }

            // if all fails (Windows < Vista) or we cannot call shcore API, then fall back to not DPI aware
            return CommandLineConstants.SurrogateDpiAwareNotDpiAware;
        }
        
        #endregion
    }
}
