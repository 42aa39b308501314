using System;
using System.IO;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Reporting;
using MelmeNix.Runtime;
using SimDtmFdt1;
using SimTransformer;

namespace RuntimeExample
{
    /// <summary>
    /// The jobs on FDT 1.2 DTMs through the FDT 1.2 runtime, with the stand-in FDT 1.2 DTMs (stubs/SimDtmFdt1: the
    /// communication DTM of a simulated bus and a device DTM for a simulated transmitter on it, found by their ProgIDs):
    /// a project with the device below the communication DTM, online, upload/download, the DTM's command function and
    /// report, saved and opened again with the DTM's data kept.
    /// </summary>
    public static class Fdt1Jobs
    {
        /// <summary>
        /// Registers the stand-in FDT 1.2 DTMs where the FDT 1.2 runtime's catalog looks for them (the registry), and
        /// installs the stand-in protocol transformer (stubs/SimTransformer) in the FDT registry's protocol folder, where
        /// the runtime's transformer manager finds it for the FDT 1/2 interops of a project.
        /// </summary>
        public static void Install()
        {
            Console.WriteLine("Stand-in FDT 1.2 DTMs registered in " + SimDtmFdt1Deployment.Deploy());
            try
            {
                SimTransformerDeployment.Deploy(SimTransformerDeployment.RegistryFolder);
                Console.WriteLine("Stand-in protocol transformer installed in " + SimTransformerDeployment.RegistryFolder);
            }
            catch (UnauthorizedAccessException exception)
            {
                Console.WriteLine("Stand-in protocol transformer not installed (no FDT 1/2 interop): " + exception.Message);
            }
        }

        public static void Run(IRuntimeFrame frame, ConsoleEnvironment environment, IDTMCatalog catalog, string databaseFolder)
        {
            IDeviceTypeInfoEntry busType = catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == SimBusFdt1Dtm.BusMasterTypeId);
            IDeviceTypeInfoEntry deviceType = catalog.DeviceTypeQuery(string.Empty, string.Empty).FirstOrDefault(d => d.Id == SimDeviceFdt1Dtm.DeviceTypeIdValue);
            if (busType == null || deviceType == null)
            {
                Console.WriteLine("FDT 1.2 jobs: the stand-in FDT 1.2 DTMs are not in the catalog (FDT 1.2 runtime not enabled?)");
                return;
            }

            string projectName = "FDT 1.2 example " + DateTime.Now.ToString("yyyyMMdd-HHmmss");
            Console.WriteLine("FDT 1.2 jobs, project \"" + projectName + "\":");
            Console.WriteLine("  catalog: {0} ({1}), {2} ({3})", busType.Name, busType.DTMType, deviceType.Name, deviceType.DTMType);
            IFrameProject project = frame.CreateProject(projectName, environment, environment);
            string dtmId;
            try
            {
                // topology: the communication DTM at the root, the device on its channel
                IDTMListItem busItem = project.DTMs.AddDtm(frame.RuntimeFactory.CreateTypeInfoProvider(busType));
                IDTMListItem item = project.DTMs.AddDtm(frame.RuntimeFactory.CreateTypeInfoProvider(deviceType));
                dtmId = item.DTMID;
                project.Topology.AddDTM(busItem.DTMID, null, null, true);
                Console.WriteLine("  device may go on channel {0}: {1}", SimBus1Channel.ChannelId, project.Topology.ValidateAddDTM(item.DTMID, busItem.DTMID, SimBus1Channel.ChannelId));
                project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBus1Channel.ChannelId, true);

                using (IDTMProxy busProxy = busItem.OpenDTM())
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    SimDeviceFdt1Dtm dtm = Instance<SimDeviceFdt1Dtm>(item);
                    SimFdt1Device device = SimBus1.Device(dtm.BusAddress);
                    Console.WriteLine("  {0} runs ({1}), channels: {2}; {3} runs ({4}) at bus address {5}", busItem.TAG, busProxy.DTMState, string.Join(", ", busProxy.CommChannelInfos.Select(c => c.Id)), item.TAG, proxy.DTMState, dtm.BusAddress);

                    // online, upload, download, offline
                    proxy.GoOnline(ConnectMode.Online);
                    Fdt2Jobs.WaitFor(() => proxy.IsOnline);
                    Console.WriteLine("  online: device DTM {0}, connected to its device {1}", proxy.IsOnline, dtm.IsOnline);
                    device.Write("Unit", "K");
                    Console.WriteLine("  upload: {0}; Unit in the DTM's data now {1}", Fdt2Jobs.Transfer(proxy, true), dtm.Get("Unit"));
                    dtm.Set("UpperRange", "250");
                    Console.WriteLine("  download: {0}; UpperRange in the device now {1}", Fdt2Jobs.Transfer(proxy, false), device.Read("UpperRange"));
                    proxy.GoOffline(true);
                    Fdt2Jobs.WaitFor(() => !proxy.IsOnline);
                    Console.WriteLine("  offline: {0}", !proxy.IsOnline);

                    // functions and report
                    Console.WriteLine("  functions: " + string.Join(", ", proxy.DTMFunctions.FunctionItems.Select(f => f.Label + " (" + f.GetType().Name + ")")));
                    CommandFunction command = proxy.DTMFunctions.FunctionItems.OfType<CommandFunction>().First();
                    dtm.Set("Unit", "degF");
                    dtm.Set("Damping", "5");
                    Fdt2Jobs.Execute(proxy, command);
                    Console.WriteLine("  command function \"{0}\" ran: Unit {1}, Damping {2}", command.Label, dtm.Get("Unit"), dtm.Get("Damping"));
                    ExecutableReport report = proxy.AvailableReports.AvailableReports.OfType<ExecutableReport>().First();
                    try
                    {
                        string reportFile = proxy.GetReport(report.ReportId, new Uri(Path.Combine(databaseFolder, "reports") + Path.DirectorySeparatorChar));
                        Console.WriteLine("  report \"{0}\": {1} ({2} bytes)", report.Label, reportFile, new FileInfo(reportFile).Length);
                    }
                    catch (InvalidOperationException exception)
                    {
                        // the runtime allows a function's documentation by the function element's name and its
                        // printable attribute, which it compares with hidden strings (see the README)
                        Console.WriteLine("  report \"{0}\" (function {1}) refused by the runtime: {2}", report.Label, report.LinkedFunctionId, exception.Message);
                    }
                }

                project.SaveProject(true);
                Console.WriteLine("  saved");
            }
            finally
            {
                project.DisposeRequest(true);
            }

            IFrameProject reopened = frame.OpenProject(projectName, environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, environment);
            try
            {
                IDTMListItem item = reopened.DTMs.Single(i => i.DTMID == dtmId);
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    SimDeviceFdt1Dtm dtm = Instance<SimDeviceFdt1Dtm>(item);
                    Console.WriteLine("  opened again: {0} {1}, Tag {2}, UpperRange {3}", item.TAG, proxy.DTMState, dtm.Get("Tag"), dtm.Get("UpperRange"));
                }
            }
            finally
            {
                reopened.DisposeRequest(true);
            }
        }

        /// <summary>The running stand-in DTM (the COM object) that the runtime created for a DTM of the project.</summary>
        public static T Instance<T>(IDTMListItem item) where T : SimFdt1Dtm
        {
            T dtm = null;
            Fdt2Jobs.WaitFor(() => (dtm = SimFdt1Dtm.Instances.OfType<T>().LastOrDefault(d => new Guid(d.SystemTag) == item.SystemTag && !d.Released)) != null);
            return dtm;
        }
    }
}
