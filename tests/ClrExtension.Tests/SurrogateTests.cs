/*
 * Tests run the host side (SurrogateManager, its service host and the host object table) and the
 * proxy side (ObjectManagerServiceChannel and the client table) in one process, joined through the
 * server id that StartServer returns. WithSurrogate builds them in a fixed order: the host is set
 * up and started before the channel connects, and the client table is linked into ClientInvocation
 * before Initialize so that calls coming back from the host find it. The tests load and drive a
 * DTM through a remote proxy, and check that failures in the host arrive as ClrExtensionException.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Fdt;
using Fdt.ClrExtension;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Proxy;
using Fdt.ClrExtension.Common.Surrogate;
using Fdt.ClrExtension.Exceptions;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Xunit;

namespace ClrExtension.Tests
{
    /// <summary>
    /// The host process's surrogate manager and service host, run in this process, serve the
    /// stand-in DTM over the named pipe to the proxy's channel and object table, as
    /// SurrogateProcess joins them after it has started the host process.
    /// </summary>
    public class SurrogateTests
    {
        /// <summary>
        /// The proxy side's local invocation: the calls of the host go to the client's table.
        /// </summary>
        private class ClientInvocation : IGenericInvocation
        {
            /// <summary>
            /// Set only after the channel and the client table exist; a call from the host before
            /// then would find Table null.
            /// </summary>
            public ManagedObjectTable Table { get; set; }

            public void InvokeDispose(ObjectReference target)
            {
                Table.LocalInvocation.InvokeDispose(target);
            }

            public InvokeResult InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
            {
                return Table.LocalInvocation.InvokeMethod(target, method, parameterCarriers);
            }
        }

        private static void WithSurrogate(Action<ObjectManagerServiceChannel, ManagedObjectTable> job)
        {
            using (var surrogateManager = new SurrogateManager(Thread.CurrentThread))
            using (var serviceHost = new SurrogateManagerServiceHost(surrogateManager))
            using (var hostTable = new ManagedObjectTable(serviceHost))
            {
                // Setup links the manager to the service host and the host table before the server
                // is started.
                surrogateManager.Setup(serviceHost, hostTable);
                var serverId = serviceHost.StartServer();

                var clientInvocation = new ClientInvocation();
                using (var channel = new ObjectManagerServiceChannel(serverId, clientInvocation))
                {
                    channel.Connect();
                    using (var clientTable = new ManagedObjectTable(channel))
                    {
                        clientInvocation.Table = clientTable;
                        channel.Initialize(null, null);
                        job(channel, clientTable);
                    }
                    // The client table has been disposed by this point, while the channel was
                    // still connected.
                    channel.Disconnect();
                }
            }
        }

        [Fact]
        public void Host_serves_the_DTM_over_the_named_pipe_as_a_remote_proxy()
        {
            WithSurrogate((channel, clientTable) =>
            {
                var dtmRootPath = SimDtmFolder.RootPath;
                // dtmRootPath is passed by ref. The assert below checks that it comes back equal
                // to the DTM folder.
                var reference = channel.LoadDtm(ref dtmRootPath, SimDtmFolder.ClassReference(SimDtmFolder.DtmClass));
                var dtm = (IDtm)clientTable.GetOrAddRemoteObject(reference);
                Assert.Equal(SimDtmFolder.RootPath, dtmRootPath);

                var systemTag = Guid.NewGuid();
                // Init uses the root path returned by LoadDtm. The system tag given here is
                // checked against DtmSystemTag at the end of the test.
                dtm.Init(dtmRootPath, null, systemTag, new UserInfo(), null);
                var onlineStates = new BlockingCollection<OnlineState>();
                // State changes come back from the host, so they are collected in a blocking
                // collection and awaited with a timeout.
                dtm.OnlineStateChanged += (tag, state, error) => onlineStates.Add(state);
                dtm.EnableCommunication(null, ConnectMode.Normal);

                var progress = new List<int>();
                var completed = new ManualResetEvent(false);
                var requests = new FdtList<WriteRequest> { new WriteRequest { Id = "Tag", Value = "PT-7" }, new WriteRequest { Id = "Unit", Value = "kPa" } };
                // Two requests give the expected progress: 1 of 2 done is 50 percent and 2 of 2 is
                // 100 percent.
                var asyncResult = dtm.DeviceData.BeginWrite(requests, (info, state) => progress.Add(info.PercentComplete), result => completed.Set(), null);
                var responses = dtm.DeviceData.EndWrite(asyncResult);

                Assert.Equal(new[] { "PT-7", "kPa" }, responses.Select(r => r.Value));
                // The completion callback can arrive after EndWrite returns, so it is awaited.
                Assert.True(completed.WaitOne(5000));
                Assert.Equal(new[] { 50, 100 }, progress);
                OnlineState onlineState;
                Assert.True(onlineStates.TryTake(out onlineState, 5000));
                Assert.Equal(OnlineState.Online, onlineState);
                Assert.Equal(systemTag, dtm.DtmSystemTag);
            });
        }

        [Fact]
        public void Load_failure_in_the_host_comes_back_as_ClrExtensionException()
        {
            WithSurrogate((channel, clientTable) =>
            {
                var dtmRootPath = SimDtmFolder.RootPath;
                // The class name must appear in the message, which shows that the host's failure
                // detail survives the trip back.
                var exception = Assert.Throws<ClrExtensionException>(() => channel.LoadDtm(ref dtmRootPath, SimDtmFolder.ClassReference("SimDtmFdt2.NoSuchDtm")));
                Assert.Contains("SimDtmFdt2.NoSuchDtm", exception.Message);
            });
        }

        [Fact]
        public void Closing_a_window_the_host_does_not_know_is_refused_as_such()
        {
            WithSurrogate((channel, clientTable) =>
            {
                // A random Guid names no open window, and the host's ArgumentException must arrive
                // as the inner exception.
                var exception = Assert.Throws<ClrExtensionException>(() => channel.CloseDtmUserInterface(new HostWindowReference(Guid.NewGuid())));
                Assert.IsType<ArgumentException>(exception.InnerException);
            });
        }
    }
}
