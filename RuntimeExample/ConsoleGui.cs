/*
 * Plays the caller's user interface on the console, printing each request instead of showing
 * anything. OpenWindow and OpenDialog both return a new ConsoleWindow that keeps this object and
 * the DTM id, and each Windows Forms control handed to such a window adds one to the shared
 * ControlsShown count. Message boxes are answered OK, no progress display is offered, and captions
 * pass through unchanged.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace RuntimeExample
{
    /// <summary>
    /// The caller's user interface on the console: a DTM window prints what it is handed (the Windows Forms control of
    /// an FDT 2 DTM user interface and the items it lists); message boxes are printed and answered OK.
    /// </summary>
    public sealed class ConsoleGui : IEnvironmentGui
    {
        /// <summary>The number of DTM user interface controls the windows were handed.</summary>
        public int ControlsShown { get; private set; }

        /// <summary>
        /// Only dtmId, caption and functionId are used; the callback is not kept, so the window
        /// never reports back to the DTM.
        /// </summary>
        public IEnvironmentWindow OpenWindow(string dtmId, string caption, string functionId, bool isDefaultOfflineWindow, bool isDefaultOnlineWindow, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            Console.WriteLine("  [window] opened for DTM {0}: {1} (function {2})", dtmId, caption, functionId);
            return new ConsoleWindow(this, dtmId);
        }

        /// <summary>
        /// A dialog is the same console window; its ShowModal returns at once.
        /// </summary>
        public IEnvironmentDialog OpenDialog(string dtmId, string caption, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback)
        {
            Console.WriteLine("  [dialog] opened for DTM {0}: {1}", dtmId, caption);
            return new ConsoleWindow(this, dtmId);
        }

        public DTMDialog.ResultMessageEnum ShowDialog(string dtmId, string text, string caption, DTMDialog.MessageButtonsEnum buttons, DTMDialog.MessageTypeEnum icon, DTMDialog.DefaultMessageButtonsEnum defaultButton, string helpFile, string helpContext)
        {
            Console.WriteLine("  [message] {0}: {1}", caption, text);
            // The answer is OK whatever buttons are offered, so a DTM asking yes or no still gets
            // buttonOk.
            return DTMDialog.ResultMessageEnum.buttonOk;
        }

        public Fdt.Frame.Ui.IProgressUi ShowProgress(string dtmId, string caption, Fdt.Frame.Ui.CancelEventHandler cancelCallback)
        {
            // Returns no progress display, so callers get null and cancelCallback is never
            // invoked.
            return null;
        }

        public string GetWindowCaption(string dtmId, string defaultCaption, bool defaultCaptionIsApplicationId)
        {
            // The default caption is returned even when it is marked as an application id.
            return defaultCaption;
        }

        public bool NotifyUiFunctionFailedToClose(string dtmId, UiFunction uiFunction, string dtmTag, bool unexpectedError)
        {
            // Reads uiFunction.Label, so a null uiFunction throws here.
            Console.WriteLine("  [window] the user interface {0} of DTM {1} did not close", uiFunction.Label, dtmId);
            return true;
        }

        private sealed class ConsoleWindow : IEnvironmentDialog
        {
            private readonly ConsoleGui gui;
            private readonly string dtmId;

            public ConsoleWindow(ConsoleGui gui, string dtmId)
            {
                this.gui = gui;
                this.dtmId = dtmId;
            }

            public void AddWinFormsControl(Control userControl)
            {
                // Only a ListBox has its items listed; a ListBox holding A and B prints ": A, B",
                // any other control just its type name, and every control is counted.
                var list = userControl as ListBox;
                Console.WriteLine("  [window] DTM {0} shows a {1}{2}", dtmId, userControl.GetType().Name, list == null ? string.Empty : ": " + string.Join(", ", list.Items.Cast<object>()));
                gui.ControlsShown++;
            }

            public void AddWPFControl(System.Windows.UIElement uiElement)
            {
                // WPF elements are printed but do not add to ControlsShown.
                Console.WriteLine("  [window] DTM {0} shows a WPF element", dtmId);
            }

            public void CloseWindow()
            {
                Console.WriteLine("  [window] DTM {0} closed its window", dtmId);
            }

            public bool OnDtmCloseRequest()
            {
                // Every close request from the DTM is accepted.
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
}
