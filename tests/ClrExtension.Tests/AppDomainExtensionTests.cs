/*
 * Each test builds its own AppDomainExtensionManager inside a using block with one
 * AppDomainCreationMode, creates proxies from loading infos that SimDtmFolder gives, and drives
 * them as a frame application would: Init, Begin/End pairs with progress and completion callbacks,
 * events, and channel callbacks. Callbacks and events can arrive from another AppDomain after the
 * call that caused them returns. So they are collected in BlockingCollections or signalled through
 * ManualResetEvents, and each wait times out after 5 seconds. Disposing the manager ends each
 * test, and two tests check what happens to objects that outlive that disposal. One test counts
 * AppDomains by reading the manager's private _appDomains list through reflection.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Threading;
using AppDomainExtension;
using AppDomainExtension.Configuration;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.InteractionManagement.Configuration;
using Xunit;

namespace ClrExtension.Tests
{
    /// <summary>
    /// Loads the objects of the stand-in DTM into separate AppDomains through the
    /// AppDomainExtensionManager and calls them through its proxies and carriers.
    /// </summary>
    public class AppDomainExtensionTests
    {
        /// <summary>
        /// Only the creation mode is set; the interaction manager configuration is passed as a
        /// newly constructed object with no properties set.
        /// </summary>
        private static AppDomainExtensionManager CreateManager(AppDomainCreationMode mode)
        {
            return new AppDomainExtensionManager(
                new AppDomainExtensionConfiguration { AppDomainCreationMode = mode },
                new InteractionManagerConfiguration());
        }

        /// <summary>
        /// Wraps a text telegram such as "READ PV" or "WRITE PV=7.5" as UTF-8 bytes. The channel
        /// test decodes the answers the same way.
        /// </summary>
        private static TransactionRequest Telegram(string text)
        {
            return new TransactionRequest { Data = Encoding.UTF8.GetBytes(text) };
        }

        /// <summary>
        /// Runs once for each mode that loads objects; AppDomainCreationMode.Off is tested
        /// separately, where creating a proxy throws.
        /// </summary>
        [Theory]
        [InlineData(AppDomainCreationMode.SharedAppDomain)]
        [InlineData(AppDomainCreationMode.OneAppDomainPerFdtObject)]
        [InlineData(AppDomainCreationMode.OneAppDomainPerDtm)]
        public void Dtm_reads_device_data_with_progress_and_raises_events_through_the_proxy(AppDomainCreationMode mode)
        {
            using (var manager = CreateManager(mode))
            {
                var loadingInfo = SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass);
                var dtm = manager.CreateDtmProxy(loadingInfo);
                Assert.Equal(SimDtmFolder.RootPath, loadingInfo.DtmRootPath);

                // Init takes the root path from the loading info, so the assertion just above pins
                // down the folder the DTM is initialized from.
                dtm.Init(loadingInfo.DtmRootPath, null, loadingInfo.DtmSystemTag, new UserInfo(), null);
                var onlineStates = new BlockingCollection<OnlineState>();
                // Subscribed before EnableCommunication so that a state change raised during that
                // call is not missed.
                dtm.OnlineStateChanged += (tag, state, error) => onlineStates.Add(state);
                dtm.EnableCommunication(null, ConnectMode.Normal);

                var progress = new List<int>();
                var completed = new ManualResetEvent(false);
                // Two requests, so the expected progress is one step of 100 / 2 per answered
                // request: 50, then 100.
                var requests = new FdtList<ReadRequest> { new ReadRequest { Id = "Tag" }, new ReadRequest { Id = "UpperRange" } };
                var asyncResult = dtm.DeviceData.BeginRead(requests, (info, state) => progress.Add(info.PercentComplete), result => completed.Set(), "read");
                // EndRead blocks for the responses, but the completion callback is awaited
                // separately below with a timeout and is not assumed to have run yet.
                var responses = dtm.DeviceData.EndRead(asyncResult);

                Assert.Equal(new[] { "SIM-PT-100", "10" }, responses.Select(r => r.Value));
                Assert.True(completed.WaitOne(5000));
                Assert.Equal(new[] { 50, 100 }, progress);
                // The "read" state passed to BeginRead must come back unchanged on the result
                // returned through the proxy.
                Assert.Equal("read", asyncResult.AsyncState);
                OnlineState onlineState;
                // Waits up to 5 seconds for the first online state change, which must be Online.
                Assert.True(onlineStates.TryTake(out onlineState, 5000));
                Assert.Equal(OnlineState.Online, onlineState);
                Assert.Equal(loadingInfo.DtmSystemTag, dtm.DtmSystemTag);
            }
        }

        /// <summary>
        /// Three objects are created: two DTM proxies that differ only in root path, and an info
        /// builder. The expected counts are 1 when all share a domain, 3 with one per object, and 2
        /// with one per DTM.
        /// </summary>
        [Theory]
        [InlineData(AppDomainCreationMode.SharedAppDomain, 1)]
        [InlineData(AppDomainCreationMode.OneAppDomainPerFdtObject, 3)]
        [InlineData(AppDomainCreationMode.OneAppDomainPerDtm, 2)]
        public void Creation_mode_decides_how_many_AppDomains_the_objects_get(AppDomainCreationMode mode, int expectedAppDomains)
        {
            using (var manager = CreateManager(mode))
            {
                manager.CreateDtmProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass));
                manager.CreateDtmInfoBuilderProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.InfoBuilderClass));
                var secondDtm = SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass);
                // The second DTM differs from the first only in its root path, which is what gives
                // it a second domain in OneAppDomainPerDtm mode.
                secondDtm.DtmRootPath = SimDtmFolder.SecondRootPath;
                manager.CreateDtmProxy(secondDtm);

                // The count is read from the manager's private _appDomains field by reflection.
                // Renaming that field or changing its type from List<AppDomain> breaks this test.
                var appDomains = (List<AppDomain>)typeof(AppDomainExtensionManager)
                    .GetField("_appDomains", BindingFlags.Instance | BindingFlags.NonPublic)
                    .GetValue(manager);
                Assert.Equal(expectedAppDomains, appDomains.Count);
            }
        }

        [Fact]
        public void Without_AppDomains_the_manager_loads_nothing()
        {
            // With creation mode Off, creating a DTM proxy must throw NotSupportedException and
            // not load anything.
            using (var manager = CreateManager(AppDomainCreationMode.Off))
            {
                Assert.Throws<NotSupportedException>(() => manager.CreateDtmProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass)));
            }
        }

        [Fact]
        public void Info_builder_gives_the_DTM_info_and_its_device_types()
        {
            using (var manager = CreateManager(AppDomainCreationMode.SharedAppDomain))
            {
                var infoBuilder = manager.CreateDtmInfoBuilderProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.InfoBuilderClass));
                infoBuilder.Init(SimDtmFolder.RootPath, null, null);

                Assert.Equal("SimDtmFdt2", infoBuilder.GetDtmInfo().Name);
                // Called without progress, callback or state. EndGetSupportedTypes blocks for the
                // result, and exactly one device type is expected.
                var types = infoBuilder.EndGetSupportedTypes(infoBuilder.BeginGetSupportedTypes(null, null, null));
                Assert.Equal("Simulated pressure transmitter", types.Single().ProductName);
            }
        }

        [Fact]
        public void Async_result_finalized_after_its_AppDomain_is_unloaded_throws_nothing()
        {
            // Declared outside the using block so that the result outlives the manager's disposal.
            IAsyncResult asyncResult;
            using (var manager = CreateManager(AppDomainCreationMode.SharedAppDomain))
            {
                var infoBuilder = manager.CreateDtmInfoBuilderProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.InfoBuilderClass));
                infoBuilder.Init(SimDtmFolder.RootPath, null, null);
                asyncResult = infoBuilder.BeginGetSupportedTypes(null, null, null);
                infoBuilder.EndGetSupportedTypes(asyncResult);
            }

            // what the finalizer thread runs once the result is collected
            GC.SuppressFinalize(asyncResult);
            // SuppressFinalize keeps the GC from running Finalize a second time. Called here
            // through reflection, any exception Finalize throws surfaces as a
            // TargetInvocationException and fails the test.
            asyncResult.GetType().GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(asyncResult, null);
        }

        [Fact]
        public void Ui_function_is_initialized_and_closed_through_the_proxy()
        {
            using (var manager = CreateManager(AppDomainCreationMode.OneAppDomainPerFdtObject))
            {
                var loadingInfo = SimDtmFolder.LoadingInfo(SimDtmFolder.UiFunctionClass);
                // In OneAppDomainPerFdtObject mode the UI function gets a domain of its own.
                var uiFunction = manager.CreateDtmUiFunctionProxy(loadingInfo);

                // The returned proxy must also expose the control-function interface, not only the
                // plain UI function.
                Assert.IsAssignableFrom<IDtmUiControlFunction>(uiFunction);
                // The 7 passed to BeginInit is expected back as the Id of the close result's
                // parameter whose value is "Closed".
                uiFunction.EndInit(uiFunction.BeginInit(loadingInfo.DtmRootPath, 7, null, null, null, new UserInfo(), null, null, Guid.NewGuid(), false, null, null, null));
                var result = uiFunction.EndClose(uiFunction.BeginClose(null, null, null));
                Assert.Equal("Closed", result.ResultParameters.Single(p => p.Id == 7).Value);
            }
        }

        [Fact]
        public void Static_function_reports_progress_and_can_be_cancelled()
        {
            using (var manager = CreateManager(AppDomainCreationMode.OneAppDomainPerFdtObject))
            {
                var staticFunction = manager.CreateStaticFunctionProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.StaticFunctionClass));
                staticFunction.Init(Guid.NewGuid(), SimDtmFolder.RootPath, null, TraceEventType.Error);

                var progress = new List<int>();
                var completed = new ManualResetEvent(false);
                // The first run completes. Its result "10" and the ten progress reports are
                // checked.
                var result = staticFunction.EndExecute(staticFunction.BeginExecute(1, new FdtList<FunctionArgument>(), (info, state) => progress.Add(info.PercentComplete), ar => completed.Set(), null));
                Assert.Equal("10", result.ResultParameters.Single().Value);
                Assert.True(completed.WaitOne(5000));
                // Range(1, 10) times 10 gives 10, 20, ..., 100: one report per tenth of the work.
                Assert.Equal(Enumerable.Range(1, 10).Select(step => step * 10), progress);

                var started = new ManualResetEvent(false);
                // The second run's progress callback only signals that the function has started,
                // so CancelExecute arrives while it is still running.
                var asyncResult = staticFunction.BeginExecute(1, new FdtList<FunctionArgument>(), (info, state) => started.Set(), null, null);
                Assert.True(started.WaitOne(5000));
                staticFunction.CancelExecute(asyncResult);
                // After cancellation, EndExecute must throw FdtOperationCancelledException instead
                // of returning a result.
                Assert.Throws<FdtOperationCancelledException>(() => staticFunction.EndExecute(asyncResult));
            }
        }

        [Fact]
        public void Channel_calls_back_subscriptions_and_aborts_across_the_AppDomain()
        {
            using (var manager = CreateManager(AppDomainCreationMode.SharedAppDomain))
            {
                var dtm = manager.CreateDtmProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass));
                // Single throws unless the DTM has exactly one communication channel.
                var channel = dtm.Channels.CommunicationChannels.Single().Value;

                var changes = new BlockingCollection<string>();
                // The subscription callback receives change notifications whose data is UTF-8 text
                // such as "PV=7.5".
                channel.Subscription.EndSubscriptionInitialization(channel.Subscription.BeginSubscriptionInitialization(
                    new SubscribeRequest(), null, response => changes.Add(Encoding.UTF8.GetString(response.Data)), null, null));

                var aborts = new BlockingCollection<AbortMessage>();
                // aborts.Add is the abort callback, so an abort raised later in the DTM's domain
                // lands in the collection.
                var connection = channel.Communication.EndConnect(channel.Communication.BeginConnect(new ConnectRequest(), aborts.Add, null, null, null));
                // Both telegrams go in one request and are answered in order: the write with "OK",
                // then the read with the value just written.
                var answers = channel.Communication.EndCommunicationRequest(channel.Communication.BeginCommunicationRequest(
                    new FdtList<TransactionRequest> { Telegram("WRITE PV=7.5"), Telegram("READ PV") }, connection.CommunicationReference, null, null, null));

                Assert.Equal(new[] { "OK", "7.5" }, answers.Select(a => Encoding.UTF8.GetString(a.Data)));
                string change;
                Assert.True(changes.TryTake(out change, 5000));
                Assert.Equal("PV=7.5", change);

                // RESET gets no answer checked. It is expected to raise an abort through the
                // callback given to BeginConnect.
                channel.Communication.EndCommunicationRequest(channel.Communication.BeginCommunicationRequest(
                    new FdtList<TransactionRequest> { Telegram("RESET") }, connection.CommunicationReference, null, null, null));
                AbortMessage abort;
                Assert.True(aborts.TryTake(out abort, 5000));
                Assert.Equal("Device restarted.", abort.CommunicationError.ErrorDescriptor);
            }
        }

        [Fact]
        public void Proxies_stop_working_when_the_manager_unloads_its_AppDomains()
        {
            IDtm dtm;
            using (var manager = CreateManager(AppDomainCreationMode.SharedAppDomain))
            {
                dtm = manager.CreateDtmProxy(SimDtmFolder.LoadingInfo(SimDtmFolder.DtmClass));
                // Read while the domain is still loaded.
                Assert.Equal(new Version(2, 1), dtm.FdtVersion);
            }

            // The same proxy property is read after the manager was disposed and must throw
            // AppDomainUnloadedException.
            Assert.Throws<AppDomainUnloadedException>(() => dtm.FdtVersion);
        }
    }
}
