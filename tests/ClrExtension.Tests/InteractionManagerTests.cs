/*
 * Tests load a DTM through the interaction manager, configured with a log sink whose configuration
 * string is a fresh GUID, so each test reads only its own entries from RecordingLogSink.Entries
 * under that key. ConfigurationWithSink describes the sink from this test assembly's own name and
 * folder. TakeUntil drains the shared blocking collection until a test's condition holds or five
 * seconds pass with no new entry. Initialize must run before LoadDtm, and entries are read only
 * after the DTM calls, because the sink may receive them after those calls return. The last test
 * writes a topology parameter through ParameterInfoFactory's stream format and reads it back.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.Deployment;
using Fdt.Dtm.DataAccess;
using Fdt.Frame.ImportExport;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;
using Fdt.InteractionManagement.Logging.LogEntries;
using Fdt.InteractionManagement.Logging.ParameterInfos;
using Fdt.InteractionManagement.Logging.Sinks;
using Xunit;

namespace ClrExtension.Tests
{
    /// <summary>
    /// The interaction manager loads the stand-in DTM by reflection from its DTM folder and wraps
    /// its interfaces in interactors, which log each call to the configured log sink and hand the
    /// DTM's callbacks on on the manager's invocation thread.
    /// </summary>
    public class InteractionManagerTests
    {
        /// <summary>
        /// Builds a Normal-level configuration with one log sink loaded from this test assembly.
        /// sinkType defaults to RecordingLogSink, and sinkConfiguration is the string the sink's
        /// Initialize receives, which RecordingLogSink uses as its key in Entries.
        /// </summary>
        private static InteractionManagerConfiguration ConfigurationWithSink(string sinkConfiguration, Type sinkType = null)
        {
            sinkType = sinkType ?? typeof(RecordingLogSink);
            var configuration = new InteractionManagerConfiguration { LogLevel = LogLevel.Normal };
            configuration.SetLogSinks(new[]
            {
                new LogSinkInfo
                {
                    AssemblyInfo = new AssemblyInfo
                    {
                        Name = typeof(RecordingLogSink).Assembly.GetName().Name,
                        Path = new Uri(Path.GetDirectoryName(typeof(RecordingLogSink).Assembly.Location) + Path.DirectorySeparatorChar)
                    },
                    ClassName = sinkType.FullName,
                    Configuration = sinkConfiguration
                }
            });
            return configuration;
        }

        /// <summary>
        /// The condition is checked before each take, so a condition that already holds takes
        /// nothing. Each TryTake waits up to 5000 ms, and a timeout ends the loop with what was
        /// taken so far, so the asserts fail instead of the test hanging.
        /// </summary>
        private static List<LogEntry> TakeUntil(BlockingCollection<LogEntry> entries, Func<List<LogEntry>, bool> complete)
        {
            var taken = new List<LogEntry>();
            LogEntry entry;
            while (!complete(taken) && entries.TryTake(out entry, 5000))
            {
                taken.Add(entry);
            }
            return taken;
        }

        [Fact]
        public void Dtm_is_loaded_from_its_folder_wrapped_and_its_calls_are_logged()
        {
            // A fresh GUID keeps this test's entries apart from those of other tests that share
            // the static Entries dictionary.
            var sinkConfiguration = Guid.NewGuid().ToString();
            IInteractionManager interactionManager = new InteractionManager(ConfigurationWithSink(sinkConfiguration));
            interactionManager.Initialize(false);

            // The DTM's assembly info names its folder relative to the root path of the DTMs.
            var loadingInfo = SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass);
            // The root path is set to the parent of the DTM folder and the assembly path to the
            // bare folder name; the assertion after LoadDtm checks that the combined DTM folder
            // was written back into loadingInfo.
            loadingInfo.DtmRootPath = Path.GetDirectoryName(SimDtmFolder.RootPath);
            loadingInfo.DtmObjectRef.AssemblyInfo.Path = new Uri(SimDtmFolder.AssemblyName, UriKind.Relative);
            var dtm = interactionManager.LoadDtm(loadingInfo);

            Assert.Equal(SimDtmFolder.RootPath, loadingInfo.DtmRootPath);
            // The object handed back is not of the DTM class itself, which shows that the manager
            // returns a wrapper around the DTM.
            Assert.NotEqual(SimDtmFolder.DtmClass, dtm.GetType().FullName);

            var progressThreads = new BlockingCollection<string>();
            var requests = new FdtList<ReadRequest> { new ReadRequest { Id = "Unit" } };
            // The progress callback records the name of the thread it runs on, so the test can
            // check which thread delivered it.
            var asyncResult = dtm.DeviceData.BeginRead(requests, (info, state) => progressThreads.Add(Thread.CurrentThread.Name), null, null);
            Assert.Equal("bar", dtm.DeviceData.EndRead(asyncResult).Single().Value);
            string progressThread;
            // The callback can arrive after EndRead returns, so the thread name is awaited for up
            // to five seconds.
            Assert.True(progressThreads.TryTake(out progressThread, 5000));
            Assert.Equal("Interaction Manager Event Invoker", progressThread);

            // GetOrAdd is used instead of the indexer so the lookup works even if the sink has not
            // created its collection yet. Taking stops once both the EndRead end entry and the
            // async callback entry have arrived.
            var entries = TakeUntil(
                RecordingLogSink.Entries.GetOrAdd(sinkConfiguration, key => new BlockingCollection<LogEntry>()),
                taken => taken.OfType<EndMethodLogEntry>().Any(entry => entry.BeginEntry.MethodName == "IDeviceData.EndRead")
                         && taken.OfType<CallbackLogEntry>().Any(entry => entry.CallbackName == "IDeviceData.AsyncCallback"));
            var load = entries.OfType<LoadDtmLogEntry>().Single();
            Assert.Equal(SimDtmFolder.DtmClass, load.ClassName);
            // Only names containing Read are compared, so other calls logged while loading do not
            // affect the order check.
            Assert.Equal(
                new[] { "IDeviceData.BeginRead", "IDeviceData.EndRead" },
                entries.OfType<BeginMethodLogEntry>().Select(entry => entry.MethodName).Where(name => name.Contains("Read")));
            Assert.Contains(entries.OfType<CallbackLogEntry>(), entry => entry.CallbackName == "IDeviceData.ProgressCallback");
        }

        [Fact]
        public void Entries_queued_while_the_sink_writes_are_still_logged_when_the_manager_is_disposed()
        {
            var sinkConfiguration = Guid.NewGuid().ToString();
            IInteractionManager interactionManager = new InteractionManager(ConfigurationWithSink(sinkConfiguration, typeof(SlowFirstWriteLogSink)));
            interactionManager.Initialize(false);
            var loadingInfo = SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass);
            loadingInfo.DtmRootPath = Path.GetDirectoryName(SimDtmFolder.RootPath);
            loadingInfo.DtmObjectRef.AssemblyInfo.Path = new Uri(SimDtmFolder.AssemblyName, UriKind.Relative);
            var dtm = interactionManager.LoadDtm(loadingInfo);
            // SlowFirstWriteLogSink holds its first Log call for a second. Waiting for
            // FirstWriteStarted makes sure the FdtVersion get below is queued while that write is
            // still running.
            Assert.True(SlowFirstWriteLogSink.FirstWriteStarted.WaitOne(5000));

            // queued while the sink still writes the first batch
            Assert.Equal(new Version(2, 1), dtm.FdtVersion);
            ((IDisposable)interactionManager).Dispose();

            // Dispose is expected to have delivered the queued FdtVersion entries, so the
            // collection is read directly without waiting.
            var entries = RecordingLogSink.Entries[sinkConfiguration].ToList();
            Assert.Contains(entries.OfType<EndGetLogEntry>(), entry => entry.BeginEntry.PropertyName.EndsWith("FdtVersion"));
        }

        [Fact]
        public void Dtm_class_missing_from_its_assembly_is_refused()
        {
            // There is no Initialize call and the configuration is the default one, so the missing
            // class is refused without any log sink being set up.
            IInteractionManager interactionManager = new InteractionManager(new InteractionManagerConfiguration());

            var loadingInfo = SimDtmFolder.LoadingInfo("SimDtmFdt2.NoSuchDtm");
            Assert.Throws<InvalidOperationException>(() => interactionManager.LoadDtm(loadingInfo));
        }

        [Fact]
        public void Logged_fdt_parameter_with_derived_members_is_read_back()
        {
            // A Fdt2DtmNode is stored in a list typed by its base DtmNode, so the read-back must
            // restore both the derived type and its own member.
            var topology = new TopologyImportExport { DtmNodes = new FdtList<DtmNode> { new Fdt2DtmNode { DtmSystemGuiLabel = "PT-7" } } };
            using (var stream = new MemoryStream())
            {
                ParameterInfoFactory.Create(topology).WriteToStream(stream);
                // Rewinds the stream so the reader starts at the data just written.
                stream.Position = 0;

                var readBack = (TopologyImportExport)ParameterInfoFactory.CreateParameterInfoFromStream(stream).Parameter;
                Assert.Equal("PT-7", Assert.IsType<Fdt2DtmNode>(readBack.DtmNodes.Single()).DtmSystemGuiLabel);
            }
        }
    }

    /// <summary>
    /// Records like RecordingLogSink, but takes a second over the first batch it is given.
    /// </summary>
    public class SlowFirstWriteLogSink : RecordingLogSink, ILogSink
    {
        /// <summary>
        /// This event is static and never reset, so only the first Log call on any instance in the
        /// process is slowed.
        /// </summary>
        public static readonly ManualResetEvent FirstWriteStarted = new ManualResetEvent(false);

        /// <summary>
        /// Explicit reimplementation of ILogSink.Log, so the manager's interface calls land here.
        /// Each call records through the base Log first; the first call then sets the event and
        /// sleeps one second so the test can queue calls behind it.
        /// </summary>
        void ILogSink.Log(IEnumerable<LogEntry> logEntries)
        {
            Log(logEntries);
            if (!FirstWriteStarted.WaitOne(0))
            {
                FirstWriteStarted.Set();
                Thread.Sleep(1000);
            }
        }
    }
}
