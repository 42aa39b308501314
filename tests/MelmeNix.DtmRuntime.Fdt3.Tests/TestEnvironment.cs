using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using Fdt.Dtm.Functions;
using Fdt.Fits;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt3.Tests
{
    /// <summary>
    /// The caller of the runtime in the tests: its database (a folder), its log listener (kept in memory) and a user
    /// interface whose windows host FDT 3 web user interfaces (they record the page they are handed and answer the
    /// web UI's init and close like a browser page would).
    /// </summary>
    internal sealed class TestEnvironment : IEnvironment, IMultiUserEnvironment, ILogEventListener
    {
        private readonly ConcurrentQueue<LogEvent> log = new ConcurrentQueue<LogEvent>();

        public TestEnvironment(IDBAdapter2 database)
        {
            Database = database;
            Gui = new TestEnvironmentGui();
        }

        public IDBAdapter2 Database { get; }

        public TestEnvironmentGui Gui { get; }

        public IEnvironmentGui EnvironmentGui => Gui;

        public IMultiUserEnvironment MultiUserEnvironment => this;

        public IEnumerable<LogEvent> Log => log.ToArray();

        public bool DTMDataSynchronizationFailed(string dtmId)
        {
            return false;
        }

        public void LogEvent(LogEvent eventData)
        {
            if (eventData != null)
            {
                log.Enqueue(eventData);

                // the runtime's whole log, for looking into a failure: environment variable FDT3_TESTS_LOG = a file
                string logFile = System.Environment.GetEnvironmentVariable("FDT3_TESTS_LOG");
                if (!string.IsNullOrEmpty(logFile))
                {
                    lock (log)
                    {
                        System.IO.File.AppendAllText(logFile, eventData + (eventData.Data != null && eventData.Data.Length > 0 ? " | " + string.Join(" | ", eventData.Data) : string.Empty) + System.Environment.NewLine);
                    }
                }
            }
        }

        public void NotifyAuditTrail(AuditTrailEvent eventData)
        {
        }

        /// <summary>The errors and exceptions logged so far (for the failure messages of the tests).</summary>
        public string Errors()
        {
            return string.Join(Environment.NewLine, Log
                .Where(e => e.Type == LogEventTypeEnum.Error || e.Type == LogEventTypeEnum.Exception || e.Type == LogEventTypeEnum.ErrorMsg)
                .Select(e => e.Type + " " + e.Source + ": " + e.Message + (e.Data != null && e.Data.Length > 0 ? " " + string.Join(" | ", e.Data) : string.Empty)));
        }
    }

    /// <summary>The caller's user interface: windows for the DTMs' web UIs, message boxes answered OK.</summary>
    internal sealed class TestEnvironmentGui : IEnvironmentGui
    {
        private readonly ConcurrentQueue<TestWebUiWindow> windows = new ConcurrentQueue<TestWebUiWindow>();

        /// <summary>Set when a window was handed a web UI.</summary>
        public AutoResetEvent WebUiAdded { get; } = new AutoResetEvent(false);

        public IEnumerable<TestWebUiWindow> Windows => windows.ToArray();

        public IEnvironmentWindow OpenWindow(string dtmId, string caption, string functionId, bool isDefaultOfflineWindow, bool isDefaultOnlineWindow, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            var window = new TestWebUiWindow(this, dtmId, caption, callback);
            windows.Enqueue(window);
            return window;
        }

        public IEnvironmentDialog OpenDialog(string dtmId, string caption, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            var window = new TestWebUiWindow(this, dtmId, caption, callback);
            windows.Enqueue(window);
            return window;
        }

        public DTMDialog.ResultMessageEnum ShowDialog(string dtmId, string text, string caption, DTMDialog.MessageButtonsEnum buttons, DTMDialog.MessageTypeEnum icon, DTMDialog.DefaultMessageButtonsEnum defaultButton, string helpFile, string helpContext)
        {
            return DTMDialog.ResultMessageEnum.buttonOk;
        }

        public Fdt.Frame.Ui.IProgressUi ShowProgress(string dtmId, string caption, Fdt.Frame.Ui.CancelEventHandler cancelCallback)
        {
            return null;
        }

        public string GetWindowCaption(string dtmId, string defaultCaption, bool defaultCaptionIsApplicationId)
        {
            return defaultCaption;
        }

        public bool NotifyUiFunctionFailedToClose(string dtmId, UiFunction uiFunction, string dtmTag, bool unexpectedError)
        {
            return true;
        }
    }

    /// <summary>
    /// A window of the caller that hosts an FDT 3 web UI. Instead of loading the page into a browser it keeps what it
    /// was handed (package, start page, init arguments) and answers the web UI's init (OK) and close.
    /// </summary>
    internal sealed class TestWebUiWindow : IEnvironmentDialog, IEnvironmentDtmUiHostFdt3, IDtmWebUiHost, IDtmWebUiFunction, IDtmWebUiMessageEvents
    {
        private readonly TestEnvironmentGui gui;
        private IDtmWebUiFunctionCallback webUiCallback;

        public TestWebUiWindow(TestEnvironmentGui gui, string dtmId, string caption, IEnvironmentWindowCallback callback)
        {
            this.gui = gui;
            DtmId = dtmId;
            Caption = caption;
            Callback = callback;
        }

        public string DtmId { get; }

        public string Caption { get; }

        public IEnvironmentWindowCallback Callback { get; }

        public string WebUiPackagePath { get; private set; }

        public string StartPage { get; private set; }

        public Guid DeviceTypeId { get; private set; }

        public DtmWebUiFunctionInitArguments InitArguments { get; private set; }

        public IDtmWebUiMessaging Messaging { get; private set; }

        public bool Closed { get; private set; }

        public IDtmWebUiFunction DtmWebUiFunction => this;

        public IDtmWebUiMessageEvents DtmWebUiMessageEvents => this;

        public IDtmWebUiHost AddWebUi(string webUiPackagePath, string startPage, string dtmId, Guid deviceTypeId)
        {
            WebUiPackagePath = webUiPackagePath;
            StartPage = startPage;
            DeviceTypeId = deviceTypeId;
            gui.WebUiAdded.Set();
            return this;
        }

        public void AddWPFControl(System.Windows.UIElement uiElement)
        {
            throw new NotSupportedException("The test windows host web user interfaces only.");
        }

        public void AddWinFormsControl(System.Windows.Forms.Control userControl)
        {
            throw new NotSupportedException("The test windows host web user interfaces only.");
        }

        public void CloseWindow()
        {
            Closed = true;
        }

        public bool OnDtmCloseRequest()
        {
            return true;
        }

        public void RequestFocus()
        {
        }

        public void ShowModal()
        {
        }

        public void InitAsync(DtmWebUiFunctionInitArguments arguments, IDtmWebUiFunctionCallback callback, IDtmWebUiMessaging messaging, IWebTrace trace)
        {
            InitArguments = arguments;
            Messaging = messaging;
            webUiCallback = callback;

            // as the page does when it is loaded: it starts its messaging and reports that it is up
            ThreadPool.QueueUserWorkItem(_ =>
            {
                messaging.Init(arguments.SystemTag, Guid.NewGuid().ToString("D"), arguments.FunctionId, arguments.InvokeId);
                callback.InitCallback(arguments.InvokeId, DtmWebUiInitResult.Ok);
            });
        }

        public void CloseAsync(string invokeId, string asyncId)
        {
            ThreadPool.QueueUserWorkItem(_ =>
            {
                Messaging?.Terminate("closed");
                webUiCallback?.CloseCallback(invokeId, DtmWebUiCloseResult.Ok, null);
            });
        }

        public void DtmSpecificEventOccured(DtmWebUiMessage[] messages)
        {
        }

        public void TransactionStarted()
        {
        }

        public void TransactionCommitted(FdtFitsDataSubSetInfo[] items)
        {
        }

        public void TransactionClosed()
        {
        }
    }
}
