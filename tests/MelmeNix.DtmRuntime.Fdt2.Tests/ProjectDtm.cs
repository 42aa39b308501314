/*
 * Builds one test's project and starts its two DTMs. The communication DTM is the topology root
 * and the device DTM sits on its channel. Create checks each topology insertion before making it,
 * and the constructor then opens both DTMs in turn and waits for each to run. GoOnline, GoOffline
 * and Transfer drive only the device proxy and wait, by polling or on runtime events, for at most
 * the shared Timeout. SimDtm and SimBusDtm find the running DTM objects again by system tag, and
 * Dispose releases both proxies before disposing the project.
 */
using System;
using System.Linq;
using System.Threading;
using Fdt.Dtm;
using MelmeNix.Runtime;
using SimDtmFdt2;
using Xunit;

namespace MelmeNix.DtmRuntime.Fdt2.Tests
{
    /// <summary>
    /// A project with the stand-in communication DTM at the root of its topology and a stand-in device DTM on its
    /// channel, both running; their proxies and the DTM objects the runtime runs.
    /// </summary>
    internal sealed class ProjectDtm : IDisposable
    {
        /// <summary>
        /// Upper bound for every wait here: the WaitFor polling and the transfer event wait. Other
        /// test classes also read it for their own waits.
        /// </summary>
        public static readonly TimeSpan Timeout = TimeSpan.FromSeconds(30);
        private readonly Fdt2RuntimeFixture fixture;

        private ProjectDtm(Fdt2RuntimeFixture fixture, string name, IFrameProject project, IDTMListItem busItem, IDTMListItem item)
        {
            this.fixture = fixture;
            Name = name;
            Project = project;
            BusItem = busItem;
            Item = item;
            // The communication DTM is opened and must reach the running state before the device
            // DTM is opened; a failed assertion reports the item's DTMState and the errors logged
            // so far.
            BusProxy = busItem.OpenDTM();
            Assert.True(((IFdt2DTMListItem)busItem).WaitForRunningState(), "communication DTM not running: " + busItem.DTMState + " " + fixture.Environment.Errors());
            Proxy = item.OpenDTM();
            Assert.True(((IFdt2DTMListItem)item).WaitForRunningState(), "DTM not running: " + item.DTMState + " " + fixture.Environment.Errors());
        }

        public string Name { get; }

        public IFrameProject Project { get; }

        /// <summary>The communication DTM (root).</summary>
        public IDTMListItem BusItem { get; }

        public IDTMProxy BusProxy { get; }

        /// <summary>The device DTM (on the communication DTM's channel).</summary>
        public IDTMListItem Item { get; }

        public IDTMProxy Proxy { get; }

        /// <summary>
        /// Evaluated on every access; Single throws when no instance or more than one carries the
        /// item's system tag, so a missing or duplicated DTM object fails the test instead of
        /// yielding the wrong one.
        /// </summary>
        public SimDtm SimDtm => SimDtm.Instances.Single(d => d.DtmSystemTag == Item.SystemTag);

        public SimBusDtm SimBusDtm => SimBusDtm.Instances.Single(d => d.DtmSystemTag == BusItem.SystemTag);

        public static ProjectDtm Create(Fdt2RuntimeFixture fixture, string name)
        {
            Assert.NotNull(fixture.SimBusMasterType);
            Assert.NotNull(fixture.SimDeviceType);
            // The "N" format gives 32 hex digits without hyphens, so "create" becomes "create "
            // plus those digits and each call gets its own project name.
            name = name + " " + Guid.NewGuid().ToString("N");
            IFrameProject project = fixture.Frame.CreateProject(name, fixture.Environment, fixture.Environment);

            IDTMListItem busItem = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.SimBusMasterType));
            // A null parent and channel asks whether the DTM may be a root; the add below only
            // happens after a positive answer.
            Assert.True(project.Topology.ValidateAddDTM(busItem.DTMID, null, null), "the communication DTM may not be a root: " + fixture.Environment.Errors());
            project.Topology.AddDTM(busItem.DTMID, null, null, true);

            IDTMListItem item = project.DTMs.AddDtm(fixture.Frame.RuntimeFactory.CreateTypeInfoProvider(fixture.SimDeviceType));
            // Checks placing the device under the bus item's id on SimBusChannel.ChannelId, the
            // same place the next line adds it.
            Assert.True(
                project.Topology.ValidateAddDTM(item.DTMID, busItem.DTMID, SimBusChannel.ChannelId),
                "the device may not be added to the communication DTM's channel: " + fixture.Environment.Errors());
            project.Topology.AddDTM(item.DTMID, busItem.DTMID, SimBusChannel.ChannelId, true);
            return new ProjectDtm(fixture, name, project, busItem, item);
        }

        public void GoOnline()
        {
            Proxy.GoOnline(ConnectMode.Online);
            // The call can return before the proxy reports online, so the state is polled until it
            // does or Timeout runs out.
            WaitFor(() => Proxy.IsOnline, "online");
        }

        public void GoOffline()
        {
            Proxy.GoOffline(true);
            WaitFor(() => !Proxy.IsOnline, "offline");
        }

        /// <summary>Upload or download; true when the runtime reports it done and successful.</summary>
        public bool Transfer(bool upload)
        {
            using (var finished = new ManualResetEvent(false))
            {
                bool success = false;
                // Handlers for both directions set the same flag and event; they are subscribed
                // before the transfer starts so a finish reported at once is not missed.
                DTMUploadFinishedEventHandler uploaded = (sender, dtmId, ok) =>
                {
                    success = ok;
                    finished.Set();
                };
                DTMDownloadFinishedEventHandler downloaded = (sender, dtmId, ok) =>
                {
                    success = ok;
                    finished.Set();
                };
                Proxy.Events.DTMUploadFinished += uploaded;
                Proxy.Events.DTMDownloadFinished += downloaded;
                try
                {
                    if (upload)
                    {
                        Proxy.UploadParameters();
                    }
                    else
                    {
                        Proxy.DownloadParameters();
                    }

                    // Fails the test if no finished event arrives within Timeout; otherwise the
                    // result is the ok flag carried by the event.
                    Assert.True(finished.WaitOne(Timeout), (upload ? "upload" : "download") + " did not finish " + fixture.Environment.Errors());
                    return success;
                }
                finally
                {
                    // Unsubscribing in finally stops these handlers, which reference the disposed
                    // event, from running on later transfers of the same proxy.
                    Proxy.Events.DTMUploadFinished -= uploaded;
                    Proxy.Events.DTMDownloadFinished -= downloaded;
                }
            }
        }

        public void Dispose()
        {
            try
            {
                Proxy.Dispose();
                BusProxy.Dispose();
            }
            finally
            {
                // Runs even when a proxy's Dispose throws, so the project is always asked to
                // dispose.
                Project.DisposeRequest(true);
            }
        }

        public void WaitFor(Func<bool> condition, string what)
        {
            // The condition is tested before the deadline, so one already true returns at once;
            // each further round checks the deadline and then sleeps 50 ms, which can add up to 50
            // ms after the condition turns true.
            DateTime end = DateTime.UtcNow + Timeout;
            while (!condition())
            {
                Assert.True(DateTime.UtcNow < end, "not " + what + ": " + Proxy.DTMState + " " + fixture.Environment.Errors());
                Thread.Sleep(50);
            }
        }
    }
}
