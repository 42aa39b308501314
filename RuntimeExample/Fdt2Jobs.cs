/*
 * Runs an FDT 2 example session against a runtime frame, using two simulated DTMs: a communication
 * DTM for a bus and a device DTM for a transmitter on it. Run finds both types in the catalog and
 * builds a project whose topology has the communication DTM at the root and the device on its
 * channel. It then opens both DTMs and exercises a command function, online and offline, upload
 * and download, a report and the user interface, saves the project, reopens it by name and prints
 * the device DTM's reloaded data. The helpers Transfer, Execute and WaitFor turn the runtime's
 * asynchronous events and states into blocking calls, each bounded by the shared 30-second
 * Timeout. Each project is disposed in a finally block, so a step that throws still releases it.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using MelmeNix.Runtime;
using SimDtmFdt2;

namespace RuntimeExample
{
    /// <summary>
    /// The jobs on FDT 2 DTMs through the FDT 2 runtime, with the stand-in FDT 2 DTMs (stubs/SimDtmFdt2: the
    /// communication DTM of a simulated bus and a device DTM for a simulated transmitter on it): a project with both in
    /// its topology (and a device the communication DTM adds itself), online/offline, upload/download, the DTM's command function and report, its user interface, saved
    /// and loaded back.
    /// </summary>
    public static class Fdt2Jobs
    {
        /// <summary>
        /// Shared limit for Transfer's event wait and for every WaitFor poll: a step that has not
        /// finished after 30 seconds counts as failed.
        /// </summary>
        private static readonly TimeSpan Timeout = TimeSpan.FromSeconds(30);

        /// <summary>Installs the stand-in FDT 2 DTMs into the folder the FDT 2 runtime searches (setting AdditionalFdt2DtmPath).</summary>
        public static void Install(string dtmFolder)
        {
            // Prints whatever Deploy returns, appended to the message.
            Console.WriteLine("Stand-in FDT 2 DTMs installed in " + SimDtmFdt2Deployment.Deploy(dtmFolder));
        }

        public static void Run(IRuntimeFrame frame, ConsoleEnvironment environment, IDTMCatalog catalog, string databaseFolder)
        {
            // The empty query arguments fetch the whole catalog, and the entry is picked by its
            // Id; FirstOrDefault yields null when the type is absent, which the check below
            // handles.
            IDeviceTypeInfoEntry busType = catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == SimBusDtmInfoBuilder.BusMasterTypeId);
            IDeviceTypeInfoEntry deviceType = catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == SimDtmInfoBuilder.DeviceTypeId);
            // Without either type nothing is created: the method reports and returns before any
            // project exists.
            if (busType == null || deviceType == null)
            {
                Console.WriteLine("FDT 2 jobs: the stand-in FDT 2 DTMs are not in the catalog (FDT 2 runtime not enabled?)");
                return;
            }

            // The timestamp to the second makes the project name differ between runs, so a new
            // project is created each time.
            string projectName = "FDT 2 example " + DateTime.Now.ToString("yyyyMMdd-HHmmss");
            Console.WriteLine("FDT 2 jobs, project \"" + projectName + "\":");
            IFrameProject project = frame.CreateProject(projectName, environment, environment);
            string dtmId;
            try
            {
                // topology: the communication DTM at the root, the device on its channel (where the topology validates it)
                IDTMListItem busItem = project.DTMs.AddDtm(frame.RuntimeFactory.CreateTypeInfoProvider(busType));
                // The device's DTMID is kept outside the try block because the project is disposed
                // before reopening, and the reopened project's DTM is found again by this id.
                IDTMListItem item = project.DTMs.AddDtm(frame.RuntimeFactory.CreateTypeInfoProvider(deviceType));
                dtmId = item.DTMID;
                // A null parent and channel ask whether a DTM may be a root node; the answers are
                // only printed, and nothing here depends on them.
                Console.WriteLine("  device may be a root: {0}; communication DTM may be a root: {1}", project.Topology.ValidateAddDTM(item.DTMID, null, null), project.Topology.ValidateAddDTM(busItem.DTMID, null, null));
                // The communication DTM goes in first as the root, because the device is then
                // added with it as its parent node.
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                Console.WriteLine("  device may go on channel {0}: {1}", SimBusChannel.ChannelId, project.Topology.ValidateAddDTM(item.DTMID, busItem.DTMID, SimBusChannel.ChannelId));
                project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBusChannel.ChannelId, true);

                // Both proxies are disposed at the end of this block, before the project is saved.
                using (IDTMProxy busProxy = busItem.OpenDTM())
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    ((IFdt2DTMListItem)busItem).WaitForRunningState();
                    ((IFdt2DTMListItem)item).WaitForRunningState();
                    // Single throws unless exactly one simulated DTM has the item's system tag;
                    // the match gives direct access to its Data and Device, which the steps below
                    // use to change and check values outside the runtime.
                    SimDtm simDtm = SimDtm.Instances.Single(d => d.DtmSystemTag == item.SystemTag);
                    Console.WriteLine("  {0} runs ({1}), channels: {2}; {3} runs ({4}) at bus address {5}", busItem.TAG, busProxy.DTMState, string.Join(", ", busProxy.CommChannelInfos.Select(c => c.Id)), item.TAG, proxy.DTMState, simDtm.Data.Address);

                    // the communication DTM adds a device below itself (through the frame's topology)
                    CommandFunction addDevice = busProxy.DTMFunctions.FunctionItems.OfType<CommandFunction>().First();
                    // Execute blocks until the runtime reports the function finished, so the child
                    // nodes listed next already include what the command added.
                    Execute(busProxy, addDevice);
                    Console.WriteLine("  command function \"{0}\" of {1}: devices on channel {2} now {3}", addDevice.Label, busItem.TAG, SimBusChannel.ChannelId, string.Join(", ", project.Topology.AllNodes[busItem.DTMID].ChildNodes.Select(n => n.NodeID)));

                    // online, upload, download, offline
                    proxy.GoOnline(ConnectMode.Online);
                    // GoOnline returns before the DTM is online, so the state is polled; WaitFor
                    // throws TimeoutException if it never gets there.
                    WaitFor(() => proxy.IsOnline);
                    Console.WriteLine("  online: device DTM {0}, communication DTM {1}", proxy.IsOnline, busProxy.IsOnline);
                    // The value is written straight into the simulated device, so a changed Tag in
                    // the DTM's data after the upload shows that the value came from the device.
                    simDtm.Device.Write("Tag", "PT-FROM-DEVICE");
                    Console.WriteLine("  upload: {0}; Tag in the DTM's data now {1}", Transfer(proxy, true), simDtm.Data.Get("Tag"));
                    // The reverse check: the value is set in the DTM's data, downloaded, and then
                    // read back from the simulated device.
                    simDtm.Data.Set("UpperRange", "16");
                    Console.WriteLine("  download: {0}; UpperRange in the device now {1}", Transfer(proxy, false), simDtm.Device.Read("UpperRange"));
                    proxy.GoOffline(true);
                    WaitFor(() => !proxy.IsOnline);
                    Console.WriteLine("  offline: {0}", !proxy.IsOnline);

                    // functions and report
                    Console.WriteLine("  functions: " + string.Join(", ", proxy.DTMFunctions.FunctionItems.Select(f => f.Label + " (" + f.GetType().Name + ")")));
                    // First throws if the device DTM offers no command function.
                    CommandFunction command = proxy.DTMFunctions.FunctionItems.OfType<CommandFunction>().First();
                    // Unit is set before the command runs, and both Unit and Tag are printed
                    // afterwards to show what the command changed.
                    simDtm.Data.Set("Unit", "psi");
                    Execute(proxy, command);
                    Console.WriteLine("  command function \"{0}\" ran: Unit {1}, Tag {2}", command.Label, simDtm.Data.Get("Unit"), simDtm.Data.Get("Tag"));
                    // Tag is set after the command so this is the value saved with the project;
                    // the reopened DTM prints it again at the end.
                    simDtm.Data.Set("Tag", "PT-SAVED");
                    ExecutableReport report = proxy.AvailableReports.AvailableReports.OfType<ExecutableReport>().First();
                    // The trailing separator makes the Uri name a folder; GetReport returns the
                    // path of the file it wrote, which is read back below.
                    string reportFile = proxy.GetReport(report.ReportId, new Uri(Path.Combine(databaseFolder, "reports") + Path.DirectorySeparatorChar));
                    // Skip(1) leaves out the report file's first line.
                    Console.WriteLine("  report \"{0}\": {1} ({2})", report.Label, reportFile, string.Join("; ", File.ReadAllLines(reportFile).Skip(1)));

                    // user interface (shown in a window of the caller, see ConsoleGui)
                    var gui = (ConsoleGui)environment.EnvironmentGui;
                    // The count is taken before opening, so the wait below succeeds only when a
                    // new control has been shown.
                    int shown = gui.ControlsShown;
                    Console.WriteLine("  user interface opened: {0}", proxy.OpenGUI(false));
                    WaitFor(() => gui.ControlsShown > shown);
                    // The user interfaces are closed while the proxies are still open.
                    proxy.CloseAllGUIs();
                }

                project.SaveProject(true);
                Console.WriteLine("  saved");
            }
            finally
            {
                // Runs even when a step throws, so the project is released before the method
                // leaves or reopens it.
                project.DisposeRequest(true);
            }

            // The project is opened for writing; the competing users reported in competitors are
            // not used.
            IFrameProject reopened = frame.OpenProject(projectName, environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, environment);
            try
            {
                // Single throws unless exactly one DTM in the reopened project has the saved id.
                IDTMListItem item = reopened.DTMs.Single(i => i.DTMID == dtmId);
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    ((IFdt2DTMListItem)item).WaitForRunningState();
                    SimDtm simDtm = SimDtm.Instances.Single(d => d.DtmSystemTag == item.SystemTag);
                    Console.WriteLine("  loaded back: {0} {1}, Tag {2}, address {3}", item.TAG, proxy.DTMState, simDtm.Data.Get("Tag"), simDtm.Data.Address);
                }
            }
            finally
            {
                reopened.DisposeRequest(true);
            }
        }

        /// <summary>
        /// Starts an upload (true) or download (false) and blocks until it ends. Handlers for both
        /// finish events are attached, and whichever fires records its result and signals. The
        /// result is false when no event arrives within Timeout, otherwise the event's result. Even
        /// after the event, the method waits for the proxy to leave its busy state, throwing
        /// TimeoutException if it stays busy.
        /// </summary>
        internal static bool Transfer(IDTMProxy proxy, bool upload)
        {
            using (var finished = new ManualResetEvent(false))
            {
                bool success = false;
                DTMUploadFinishedEventHandler uploaded = (sender, id, ok) => { success = ok; finished.Set(); };
                DTMDownloadFinishedEventHandler downloaded = (sender, id, ok) => { success = ok; finished.Set(); };
                proxy.Events.DTMUploadFinished += uploaded;
                proxy.Events.DTMDownloadFinished += downloaded;
                try
                {
                    if (upload)
                    {
                        proxy.UploadParameters();
                    }
                    else
                    {
                        proxy.DownloadParameters();
                    }

                    // On timeout the busy wait is skipped and the handlers are still removed by
                    // the finally block.
                    if (!finished.WaitOne(Timeout))
                    {
                        return false;
                    }

                    // the FDT 2 runtime reports the end before it leaves its busy state, and refuses the next transfer till then
                    WaitFor(() => !proxy.IsBusy);
                    return success;
                }
                finally
                {
                    // Removing the handlers keeps a later transfer from signalling this method's
                    // already disposed event.
                    proxy.Events.DTMUploadFinished -= uploaded;
                    proxy.Events.DTMDownloadFinished -= downloaded;
                }
            }
        }

        /// <summary>Runs a command function of the DTM and waits until the runtime reports it finished.</summary>
        internal static void Execute(IDTMProxy proxy, CommandFunction function)
        {
            // Runs a command function with no arguments and blocks until DTMFunctionFinished
            // arrives; the event's result is ignored, so a failed command still returns normally.
            using (var finished = new ManualResetEvent(false))
            {
                DTMFunctionFinishedEventHandler ended = (sender, id, functionId, ok, result) => finished.Set();
                proxy.Events.DTMFunctionFinished += ended;
                try
                {
                    proxy.ExecuteCommandFunction(function, new FdtList<FunctionArgument>());
                    // Polling the event through WaitFor, rather than waiting on it with a timeout,
                    // makes a missing finish event throw TimeoutException instead of passing
                    // silently.
                    WaitFor(() => finished.WaitOne(0));
                }
                finally
                {
                    proxy.Events.DTMFunctionFinished -= ended;
                }
            }
        }

        /// <summary>
        /// Polls the condition every 50 ms until it holds and throws TimeoutException once Timeout
        /// has passed. The condition is checked first, so one that already holds returns at once
        /// without sleeping.
        /// </summary>
        internal static void WaitFor(Func<bool> condition)
        {
            DateTime end = DateTime.UtcNow + Timeout;
            while (!condition())
            {
                if (DateTime.UtcNow > end)
                {
                    throw new TimeoutException("The DTM did not get there in time.");
                }

                Thread.Sleep(50);
            }
        }
    }
}
