/*
 * Tests pair two ManagedObjectTable instances in one process. Each table's outgoing invocation is
 * a TableInvocation that passes calls straight to the other table's LocalInvocation, so a remote
 * proxy on the client table reaches the host's local object without any channel. WithTables links
 * the tables only after both exist, runs the job, then disposes both. The tests cover enumerating
 * a remote dictionary, an exception from a property setter reaching the caller, and connecting an
 * event that is declared two interface levels up.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame.Storage;
using Xunit;

namespace ClrExtension.Tests
{
    /// <summary>
    /// Two object tables joined as the host and the proxy side join them: the host serves local
    /// objects, the other side calls them through its remote proxies.
    /// </summary>
    public class ManagedObjectTablePairTests
    {
        /// <summary>
        /// Counts every method call, even when no table is linked. In that case it returns an empty
        /// InvokeResult, which lets a lone table's outgoing calls be counted.
        /// </summary>
        private class TableInvocation : IGenericInvocation
        {
            public ManagedObjectTable Table { get; set; }
            public int Calls { get; private set; }

            public void InvokeDispose(ObjectReference target)
            {
                Table?.LocalInvocation.InvokeDispose(target);
            }

            public InvokeResult InvokeMethod(ObjectReference target, MethodReference method, IEnumerable<ParameterCarrier> parameterCarriers)
            {
                Calls++;
                return Table == null ? new InvokeResult() : Table.LocalInvocation.InvokeMethod(target, method, parameterCarriers);
            }
        }

        private static void WithTables(Action<ManagedObjectTable, ManagedObjectTable> job)
        {
            var toHost = new TableInvocation();
            var toClient = new TableInvocation();
            // Each table gets the invocation that leads to the other table. Table is filled in
            // afterwards because the other table does not exist yet when each one is constructed.
            using (var hostTable = new ManagedObjectTable(toClient))
            using (var clientTable = new ManagedObjectTable(toHost))
            {
                toHost.Table = hostTable;
                toClient.Table = clientTable;
                job(hostTable, clientTable);
            }
        }

        private class ReadOnlySubset : IDataSubset
        {
            public string Key => "Device";
            /// <summary>
            /// The setter throws so the test can see the remote call bring the exception back to
            /// the caller.
            /// </summary>
            public string Descriptor { get => "fixed"; set => throw new InvalidOperationException("The subset is read-only."); }
            public byte[] ReadData() => new byte[0];
            public void WriteData(byte[] value) { }
        }

        /// <summary>
        /// The event is declared only on the grandparent interface, so connecting the events of
        /// IDeviceEvents has to find it through two levels of inheritance.
        /// </summary>
        public interface IBaseEvents { event Action<int> Changed; }
        public interface IMiddleEvents : IBaseEvents { }
        public interface IDeviceEvents : IMiddleEvents { }

        private class Device : IDeviceEvents
        {
            public event Action<int> Changed;
            public void Change() => Changed?.Invoke(7);
        }

        [Fact]
        public void Remote_dictionary_enumerates_its_plain_values()
        {
            WithTables((hostTable, clientTable) =>
            {
                var values = new Dictionary<string, int> { { "Pressure", 7 }, { "Temperature", 21 } };
                var reference = hostTable.AddLocalObject<IEnumerable<KeyValuePair<string, int>>>(values);

                var remote = (IEnumerable<KeyValuePair<string, int>>)clientTable.GetOrAddRemoteObject(reference);

                Assert.Equal(values.ToList(), remote.ToList());
            });
        }

        [Fact]
        public void Remote_property_set_that_the_object_rejects_throws_at_the_caller()
        {
            WithTables((hostTable, clientTable) =>
            {
                var reference = hostTable.AddLocalObject<IDataSubset>(new ReadOnlySubset());
                var remote = (IDataSubset)clientTable.GetOrAddRemoteObject(reference);

                Assert.ThrowsAny<InvalidOperationException>(() => remote.Descriptor = "changed");
            });
        }

        [Fact]
        public void Event_of_a_grandparent_interface_is_connected_once()
        {
            var toClient = new TableInvocation();
            using (var hostTable = new ManagedObjectTable(toClient))
            {
                var device = new Device();
                var reference = hostTable.AddLocalObject<IDeviceEvents>(device);

                // The #ConnectRemoteEvents method is invoked directly on the host table. With no
                // client table linked, the forwarded event only increments the call count.
                var result = hostTable.LocalInvocation.InvokeMethod(
                    reference, new MethodReference(MethodType.SynchronousMethod, "#ConnectRemoteEvents"), null);
                device.Change();

                Assert.Null(result.Exception);
                // Exactly one outgoing call after a single Change shows that the handler was
                // attached once, not once for each interface level.
                Assert.Equal(1, toClient.Calls);
            }
        }
    }
}
