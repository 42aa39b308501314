using System;
using System.IO;
using System.Linq;
using System.Threading;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace RuntimeExample
{
    /// <summary>
    /// Drives the FDT runtime through its public API and prints what it did:
    /// starts a runtime frame with its settings (all FDT versions enabled), updates, saves and queries the DTM catalog,
    /// creates a project, adds the catalog's first device types to its DTM list and topology, saves it through the
    /// caller's database (a folder, see <see cref="FolderDatabase"/>), opens it again and compares DTMs and topology;
    /// then runs the jobs on FDT 2 DTMs (<see cref="Fdt2Jobs"/>) with the stand-in FDT 2 DTMs it installs in the DTM
    /// folder's Fdt2 folder (the stand-in FDT 3 installation goes into its Fdt3 folder).
    /// Usage: RuntimeExample [database folder] [DTM folder]
    /// </summary>
    public static class Program
    {
        public static int Main(string[] args)
        {
            string databaseFolder = args.Length > 0 ? args[0] : Path.Combine(Path.GetTempPath(), "RuntimeExample", "database");
            string dtmFolder = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dtms");
            bool verbose = Environment.GetEnvironmentVariable("RUNTIMEEXAMPLE_VERBOSE") == "1";
            MonoWpfShim.Install();

            try
            {
                Run(databaseFolder, dtmFolder, verbose);
                return 0;
            }
            catch (Exception exception)
            {
                Console.WriteLine("FAILED: " + exception);
                return 1;
            }
        }

        /// <summary>
        /// The runtime frame's settings (XML as RuntimeFrameSettings reads it): the enabled FDT versions (1.2, 2 and 3,
        /// the runtime's default; their runtimes' assemblies are beside the example), the folders the FDT 2 and the FDT 3
        /// runtime search for DTMs and DTM user interfaces loaded without AppDomains of their own
        /// (those host the controls in WPF windows, which Mono does not have; in process the Windows Forms control of an
        /// FDT 2 DTM goes to the caller's window itself).
        /// </summary>
        public static string CreateConfiguration(string dtmFolder)
        {
            return "<configuration><appSettings><settings>"
                + "<add key=\"EnabledFdtVersions\" value=\"1 2 3\"/>"
                + "<add key=\"AdditionalFdt2DtmPath\" value=\"" + System.Security.SecurityElement.Escape(Path.Combine(dtmFolder, "Fdt2")) + "\"/>"
                + "<add key=\"LocalManifestRoot\" value=\"" + System.Security.SecurityElement.Escape(Path.Combine(dtmFolder, "Fdt3")) + "\"/>"
                + "<add key=\"AppDomainCreationMode\" value=\"Off\"/>"
                + "</settings></appSettings></configuration>";
        }

        private static void Run(string databaseFolder, string dtmFolder, bool verbose)
        {
            var database = new FolderDatabase(databaseFolder);
            var environment = new ConsoleEnvironment(database, verbose) { EnvironmentGui = new ConsoleGui() };

            // 1. The runtime frame (the stand-in FDT 2 DTMs and the stand-in FDT 3 installation where it searches).
            Fdt2Jobs.Install(Path.Combine(dtmFolder, "Fdt2"));
            Console.WriteLine("Stand-in FDT 3 DTM and CLR extension installed in " + SimDtmFdt3.SimDtmFdt3Deployment.Deploy(Path.Combine(dtmFolder, "Fdt3")));
            Fdt1Jobs.Install();
            Console.WriteLine("Runtime frame: settings search DTMs in " + dtmFolder);
            IRuntimeFrame frame = new RuntimeFrameFactory().CreateRuntimeFrame(CreateConfiguration(dtmFolder));
            frame.Start(environment, new UserInformation(), environment);
            Console.WriteLine("  started for user " + frame.UserInfo.UserName);

            try
            {
                // 2. The DTM catalog: update from the installed DTMs, save, query.
                IDTMCatalog catalog = frame.GetDTMCatalog(DataAccessModeEnum.readwrite, environment);
                UpdateCatalog(catalog);
                catalog.Save();
                Console.WriteLine("  catalog saved to " + Path.Combine(databaseFolder, "catalog"));
                QueryCatalog(catalog);

                // 3. A project: DTMs and topology, saved and opened again.
                string projectName = "Example " + DateTime.Now.ToString("yyyyMMdd-HHmmss");
                ProjectJob(frame, environment, catalog, projectName);

                // 4. The jobs on FDT 2 DTMs.
                Fdt2Jobs.Run(frame, environment, catalog, databaseFolder);
                Fdt1Jobs.Run(frame, environment, catalog, databaseFolder);

                catalog.Dispose();
            }
            finally
            {
                frame.DisposeRequest(true);
                Console.WriteLine("Runtime frame disposed.");
            }
        }

        private static void UpdateCatalog(IDTMCatalog catalog)
        {
            using (var updated = new ManualResetEvent(false))
            {
                string result = null;
                int found = 0;
                catalog.Events.FoundDtm += (sender, args) => Interlocked.Increment(ref found);
                catalog.Events.Updated += (sender, message) =>
                {
                    result = message;
                    updated.Set();
                };
                Console.WriteLine("DTM catalog: update from the installed DTMs ...");
                catalog.Update();
                if (!updated.WaitOne(TimeSpan.FromMinutes(2)))
                {
                    catalog.StopUpdate();
                    throw new TimeoutException("The catalog update did not finish.");
                }

                Console.WriteLine("  update finished ({0} DTMs found){1}", found, string.IsNullOrEmpty(result) ? string.Empty : ": " + result);
            }
        }

        private static void QueryCatalog(IDTMCatalog catalog)
        {
            IDtmInfoEntry[] dtms = catalog.DTMInfoQuery(string.Empty, string.Empty);
            IDeviceTypeInfoEntry[] deviceTypes = catalog.DeviceTypeQuery(string.Empty, string.Empty);
            IProtocolEntry[] protocols = catalog.ProtocolQuery(string.Empty, string.Empty);
            IDeviceIdentificationEntry[] idents = catalog.DeviceIdentificationQuery(string.Empty, string.Empty);
            Console.WriteLine("  {0} DTMs, {1} device types, {2} protocols, {3} device identifications", dtms.Length, deviceTypes.Length, protocols.Length, idents.Length);
            foreach (IDeviceTypeInfoEntry deviceType in deviceTypes.Take(10))
            {
                Console.WriteLine("    device type: " + deviceType.Name);
            }

            foreach (IProtocolEntry protocol in protocols.Take(10))
            {
                Console.WriteLine(
                    "    protocol: {0} ({1} device types require it, {2} support it)",
                    protocol.Name,
                    catalog.DeviceTypeByProtocolQuery(new Fdt.BusCategory(protocol.ProtocolId, protocol.Name, Fdt.BusCategory.CategoryType.RequiredCommunicator)).Length,
                    catalog.DeviceTypeByProtocolQuery(new Fdt.BusCategory(protocol.ProtocolId, protocol.Name, Fdt.BusCategory.CategoryType.SupportedCommunicator)).Length);
            }

            if (deviceTypes.Length == 0)
            {
                Console.WriteLine("  (no FDT version runtime registered DTMs: the catalog is empty)");
            }
        }

        /// <summary>The id of a DTM's first communication channel, asked from its proxy (null: none, or it does not run).</summary>
        private static string FirstChannel(IDTMListItem item)
        {
            try
            {
                using (IDTMProxy proxy = item.OpenDTM())
                {
                    return proxy.HasCommChannels ? proxy.CommChannelInfos.First().Id : null;
                }
            }
            catch (NotSupportedException)
            {
                return null;
            }
        }

        private static void ProjectJob(IRuntimeFrame frame, ConsoleEnvironment environment, IDTMCatalog catalog, string projectName)
        {
            Console.WriteLine("Project \"" + projectName + "\":");
            IFrameProject project = frame.CreateProject(projectName, environment, environment);
            Console.WriteLine("  created, id " + project.ProjectID);

            // DTMs of the catalog's first device types, communication DTMs first: the first that may be a root is the
            // root, the others go into its first channel where the topology validates them.
            IDeviceTypeInfoEntry[] deviceTypes = catalog.DeviceTypeQuery(string.Empty, string.Empty).OrderBy(d => d.DTMType != Fdt.Dtm.DtmCategory.Communication).ToArray();
            string rootId = null;
            string rootChannel = null;
            foreach (IDeviceTypeInfoEntry deviceType in deviceTypes.Take(4))
            {
                try
                {
                    IDTMListItem item = project.DTMs.AddDtm(frame.RuntimeFactory.CreateTypeInfoProvider(deviceType));
                    Console.WriteLine("  DTM list: added {0} as {1} ({2})", deviceType.Name, item.DTMID, item.TAG);
                    if (rootId == null && project.Topology.ValidateAddDTM(item.DTMID, null, null))
                    {
                        project.Topology.AddDTM(item.DTMID, null, null, true);
                        rootId = item.DTMID;
                        rootChannel = FirstChannel(item);
                        Console.WriteLine("  topology: {0} added as root, channel {1}", deviceType.Name, rootChannel ?? "(none)");
                    }
                    else if (rootChannel != null && project.Topology.ValidateAddDTM(item.DTMID, rootId, rootChannel))
                    {
                        project.Topology.AddDTM(item.DTMID, rootId, rootChannel, true);
                        Console.WriteLine("  topology: {0} added below the root", deviceType.Name);
                    }
                    else
                    {
                        Console.WriteLine("  topology: {0} does not fit there (validation), it stays in the DTM list only", deviceType.Name);
                    }
                }
                catch (RuntimeFrameException exception)
                {
                    Console.WriteLine("  DTM {0} could not be added: {1}", deviceType.Name, exception.Message);
                }
            }

            int dtmCount = project.DTMs.Count();
            int nodeCount = project.Topology.AllNodes.Count();
            project.SaveProject(true);
            Console.WriteLine("  saved: {0} DTMs, {1} topology nodes", dtmCount, nodeCount);
            project.DisposeRequest(true);
            Console.WriteLine("  closed");

            IFrameProject reopened = frame.OpenProject(projectName, environment, DataAccessModeEnum.readwrite, out UserInformation[] competitors, environment);
            if (reopened == null)
            {
                throw new InvalidOperationException("The project could not be opened; locked by " + string.Join(", ", competitors.Select(c => c.UserName)));
            }

            Console.WriteLine("  opened again: {0} DTMs, {1} topology nodes (id {2})", reopened.DTMs.Count(), reopened.Topology.AllNodes.Count(), reopened.ProjectID);
            foreach (IDTMListItem item in reopened.DTMs)
            {
                Console.WriteLine("    DTM " + item.DTMID);
            }

            foreach (ITopologyNode node in reopened.Topology.RootNodes)
            {
                Console.WriteLine("    root node {0} with {1} child nodes", node.NodeID, node.ChildNodes.Count());
            }

            reopened.DisposeRequest(true);
            Console.WriteLine("  closed");
        }
    }
}
