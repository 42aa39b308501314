/*
 * Plays the runtime's caller: log events go into an in-memory queue and, when an environment
 * variable names a file, also into that file. The GUI part records every window and dialog the
 * runtime opens, and each TestWindow keeps the Windows Forms control it is handed and signals
 * ControlAdded. Message boxes always answer OK, and a synchronization failure is never reported.
 * No progress UI is given. Tests read Gui.Windows to find a DTM's control and use Errors() in
 * their failure messages.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2.Tests
{
    /// <summary>
    /// The caller of the runtime in the tests: its database (a folder), its log listener (kept in memory) and a user
    /// interface whose windows take the Windows Forms controls of FDT 2 DTM user interfaces.
    /// </summary>
    internal sealed class TestEnvironment : IEnvironment, IMultiUserEnvironment, ILogEventListener
    {
        /// <summary>
        /// A concurrent queue lets any thread enqueue without a lock; Log returns a ToArray
        /// snapshot, so enumerating it never sees events added later.
        /// </summary>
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

        /// <summary>
        /// Returns false for every DTM id.
        /// </summary>
        public bool DTMDataSynchronizationFailed(string dtmId)
        {
            return false;
        }

        public void LogEvent(LogEvent eventData)
        {
            // Null events are dropped entirely, neither queued nor written to the file.
            if (eventData != null)
            {
                log.Enqueue(eventData);

                // the runtime's whole log, for looking into a failure: environment variable FDT2_TESTS_LOG = a file
                string logFile = System.Environment.GetEnvironmentVariable("FDT2_TESTS_LOG");
                // The variable is read on each event, so setting or clearing it takes effect at
                // once; an unset or empty value writes nothing.
                if (!string.IsNullOrEmpty(logFile))
                {
                    // Locking on the queue object serializes file appends from concurrent callers
                    // so their lines do not interleave; the enqueue above happens outside this
                    // lock.
                    lock (log)
                    {
                        // Format: "Type Source: Message", then " | " and the Data entries joined
                        // by " | " when Data has any.
                        System.IO.File.AppendAllText(logFile, eventData.Type + " " + eventData.Source + ": " + eventData.Message + (eventData.Data != null && eventData.Data.Length > 0 ? " | " + string.Join(" | ", eventData.Data) : string.Empty) + System.Environment.NewLine);
                    }
                }
            }
        }

        /// <summary>
        /// Audit trail events are discarded.
        /// </summary>
        public void NotifyAuditTrail(AuditTrailEvent eventData)
        {
        }

        /// <summary>The errors and exceptions logged so far (for the failure messages of the tests).</summary>
        public string Errors()
        {
            // Keeps only Error, Exception and ErrorMsg events, one per line, with Data joined by "
            // | " after a space; returns an empty string when none were logged.
            return string.Join(Environment.NewLine, Log
                .Where(e => e.Type == LogEventTypeEnum.Error || e.Type == LogEventTypeEnum.Exception || e.Type == LogEventTypeEnum.ErrorMsg)
                .Select(e => e.Type + " " + e.Source + ": " + e.Message + (e.Data != null && e.Data.Length > 0 ? " " + string.Join(" | ", e.Data) : string.Empty)));
        }
    }

    /// <summary>The caller's user interface: windows for the DTMs' user interfaces, message boxes answered OK.</summary>
    internal sealed class TestEnvironmentGui : IEnvironmentGui
    {
        /// <summary>
        /// Windows and dialogs in the order they were opened; entries are never removed, so closed
        /// ones stay with Closed set and Last picks the newest.
        /// </summary>
        private readonly ConcurrentQueue<TestWindow> windows = new ConcurrentQueue<TestWindow>();

        /// <summary>Set when a window was handed a control.</summary>
        public AutoResetEvent ControlAdded { get; } = new AutoResetEvent(false);

        public IEnumerable<TestWindow> Windows => windows.ToArray();

        /// <summary>
        /// Every call records a new window; the function id, default-window and sizable flags are
        /// ignored.
        /// </summary>
        public IEnvironmentWindow OpenWindow(string dtmId, string caption, string functionId, bool isDefaultOfflineWindow, bool isDefaultOnlineWindow, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            var window = new TestWindow(this, dtmId, caption, callback);
            windows.Enqueue(window);
            return window;
        }

        /// <summary>
        /// Dialogs are TestWindows too, so they appear in Windows alongside ordinary windows.
        /// </summary>
        public IEnvironmentDialog OpenDialog(string dtmId, string caption, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            var window = new TestWindow(this, dtmId, caption, callback);
            windows.Enqueue(window);
            return window;
        }

        public DTMDialog.ResultMessageEnum ShowDialog(string dtmId, string text, string caption, DTMDialog.MessageButtonsEnum buttons, DTMDialog.MessageTypeEnum icon, DTMDialog.DefaultMessageButtonsEnum defaultButton, string helpFile, string helpContext)
        {
            // Answers OK whatever buttons, icon or default button were asked for.
            return DTMDialog.ResultMessageEnum.buttonOk;
        }

        public Fdt.Frame.Ui.IProgressUi ShowProgress(string dtmId, string caption, Fdt.Frame.Ui.CancelEventHandler cancelCallback)
        {
            // No progress UI is offered; callers get null.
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

    /// <summary>A window of the caller: keeps the Windows Forms control of the DTM user interface it is handed.</summary>
    internal sealed class TestWindow : IEnvironmentDialog
    {
        /// <summary>
        /// Back-reference used only to signal ControlAdded.
        /// </summary>
        private readonly TestEnvironmentGui gui;

        public TestWindow(TestEnvironmentGui gui, string dtmId, string caption, IEnvironmentWindowCallback callback)
        {
            this.gui = gui;
            DtmId = dtmId;
            Caption = caption;
            Callback = callback;
        }

        public string DtmId { get; }

        public string Caption { get; }

        public IEnvironmentWindowCallback Callback { get; }

        /// <summary>
        /// Null until AddWinFormsControl runs; tests poll for a non-null control.
        /// </summary>
        public Control Control { get; private set; }

        public bool Closed { get; private set; }

        public void AddWinFormsControl(Control userControl)
        {
            // ControlAdded auto-resets, so one waiter is released per signal, and two controls
            // added before any wait leave a single signal.
            Control = userControl;
            gui.ControlAdded.Set();
        }

        public void AddWPFControl(System.Windows.UIElement uiElement)
        {
            // Any WPF control is refused with NotSupportedException.
            throw new NotSupportedException("The test windows host Windows Forms controls only.");
        }

        public void CloseWindow()
        {
            // Only records the close; the control stays referenced.
            Closed = true;
        }

        public bool OnDtmCloseRequest()
        {
            // Always lets the DTM close the window.
            return true;
        }

        public void RequestFocus()
        {
        }

        public void ShowModal()
        {
        }
    }
}
