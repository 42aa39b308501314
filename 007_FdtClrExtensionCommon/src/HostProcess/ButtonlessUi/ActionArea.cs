/*
 * Windows Forms bar that shows buttons for two action sources: standard actions on the right edge
 * and application-specific actions from the left edge. Initialize swaps the sources and subscribes
 * to their change events. Each initialization or change rebuilds the affected button list and lays
 * the buttons out. It then hides buttons that no longer fit and renumbers the tab order. Clicks
 * are mapped back to action ids and forwarded to the sources. Calls made from other threads are
 * moved onto the control's thread with Invoke.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using Fdt.ClrExtension.Common.HostProcess.ButtonlessUi.Texts;
using Fdt.ClrExtension.Common.HostProcess.ButtonlessUi.Icons;

using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

namespace Fdt.ClrExtension.Common.HostProcess.ButtonlessUi
{
    public class ActionArea : UserControl
    {
        /// <summary>
        /// Stored in each standard button's Tag; HandleStandardButtonClick maps it to one or two
        /// standard action invocations.
        /// </summary>
        enum StandardButtonType
        {
            Ok,
            Apply,
            Cancel,
            Close,
            Help
        }

        /// <summary>
        /// Kept in display order from left to right, and holds zero, one or three buttons.
        /// </summary>
        private readonly List<Button> _standardButtons;
        /// <summary>
        /// One button per application-specific item, at the same index as its item, with the item's
        /// ActionId in Tag.
        /// </summary>
        private readonly List<Button> _customButtons;
        /// <summary>
        /// Non-null exactly while the current standard items include a Help item.
        /// </summary>
        private Control _helpButton;

        private IStandardActions _standardActions;
        private IApplicationSpecificActions _customActions;

        private IContainer components;

        /// <summary>
        /// Standard Constructor
        /// </summary>
        public ActionArea()
        {
            _standardButtons = new List<Button>();
            _customButtons = new List<Button>();
            InitializeComponent();
        }

        public void Initialize(IStandardActions standardActions, IApplicationSpecificActions customActions)
        {
            // Invoke blocks until the call has run on the control's thread.
            if (InvokeRequired)
            {
                Invoke(new Action(() => Initialize(standardActions, customActions)));
                return;
            }

            // Unsubscribes from the previous sources before replacing them, so the old sources
            // stop calling into this control.
            UnregisterEvents();
            _standardActions = standardActions;
            _customActions = customActions;
            RegisterEvents();
            UpdateStandardActions();
            UpdateCustomActions();
            LayoutButtons();
        }

        /// <summary>
        /// Positions are not recomputed here: standard and help buttons follow the right edge
        /// through their Right anchor and custom buttons stay at the left. Only which buttons still
        /// fit, and the tab order, are re-evaluated.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            UpdateVisibleAndTabIndex();
        }

        private static void SetButton(Control button, string text, bool enabled, object tag)
        {
            button.Text = text;
            button.Enabled = enabled;
            button.Tag = tag;
        }

        private void RegisterEvents()
        {
            if (_standardActions != null)
            {
                _standardActions.StandardActionItemSetChanged += HandleStandardActionItemSetChanged;
            }
            if (_customActions != null)
            {
                _customActions.ApplicationSpecificActionItemSetChanged += HandleApplicationSpecificActionItemSetChanged;
            }
        }

        private void UnregisterEvents()
        {
            if (_standardActions != null)
            {
                _standardActions.StandardActionItemSetChanged -= HandleStandardActionItemSetChanged;
            }
            if (_customActions != null)
            {
                _customActions.ApplicationSpecificActionItemSetChanged -= HandleApplicationSpecificActionItemSetChanged;
            }
        }

        private void UpdateStandardActions()
        {
            // With no source or no item set, all standard buttons and the help button are removed.
            if (_standardActions == null || _standardActions.ActionItemSet == null)
            {
                PrepareButtons(_standardButtons, 0, true);
                PrepareHelpButton(false);
                return;
            }

            var standardActionItems = _standardActions.ActionItemSet;
            var applyAction = standardActionItems.FirstOrDefault(a => a.ActionId == StandardActionId.Ok);
            var cancelAction = standardActionItems.FirstOrDefault(a => a.ActionId == StandardActionId.Cancel);

            // Ok and Cancel items give three buttons (Ok, Cancel, Apply), with the Ok button
            // enabled only when both items are. Cancel alone gives one Close button, Ok alone
            // gives one Apply button, and neither gives none.
            if (cancelAction != null)
            {
                if (applyAction != null)
                {
                    PrepareButtons(_standardButtons, 3, true);
                    SetButton(_standardButtons[0], StandardButtonTexts.Ok, applyAction.Enabled && cancelAction.Enabled, StandardButtonType.Ok);
                    SetButton(_standardButtons[1], StandardButtonTexts.Cancel, cancelAction.Enabled, StandardButtonType.Cancel);
                    SetButton(_standardButtons[2], StandardButtonTexts.Apply, applyAction.Enabled, StandardButtonType.Apply);
                }
                else
                {
                    PrepareButtons(_standardButtons, 1, true);
                    SetButton(_standardButtons[0], StandardButtonTexts.Close, cancelAction.Enabled, StandardButtonType.Close);
                }
            }
            else if (applyAction != null)
            {
                PrepareButtons(_standardButtons, 1, true);
                SetButton(_standardButtons[0], StandardButtonTexts.Apply, applyAction.Enabled, StandardButtonType.Apply);
            }
            else
            {
                PrepareButtons(_standardButtons, 0, true);
            }

            // Help is handled separately from the other buttons: its button is created or removed
            // to match the Help item, and the item's Enabled state is copied.
            var helpAction = standardActionItems.FirstOrDefault(a => a.ActionId == StandardActionId.Help);
            if (helpAction != null)
            {
                PrepareHelpButton(true);
                _helpButton.Enabled = helpAction.Enabled;
            }
            else
            {
                PrepareHelpButton(false);
            }
        }

        private void UpdateCustomActions()
        {
            if (_customActions == null)
            {
                PrepareButtons(_customButtons, 0, false);
                return;
            }
            var setActionItems = _customActions.ApplicationSpecificActionItemSet;
            int itemCount = 0;
            // A null item set is treated as zero items, so all custom buttons are removed.
            if (setActionItems != null)
            {
                itemCount = setActionItems.Count;
            }
            PrepareButtons(_customButtons, itemCount, false);
            // Existing buttons are reused in place, so after this loop button i reflects item i.
            for (int i = 0; i < itemCount; i += 1)
            {
                var button = _customButtons[i];
                var panel = setActionItems[i];
                SetButton(button, panel.Label, panel.Enabled, panel.ActionId);
            }
        }

        /// <summary>
        /// Grows or shrinks the list to expectedCount and keeps existing buttons. For example, with
        /// three buttons and expectedCount 1, buttons 1 and 2 are removed from Controls and
        /// disposed, then RemoveRange(1, 2) runs. The TabIndex given to new buttons is later
        /// overwritten by UpdateVisibleAndTabIndex.
        /// </summary>
        private void PrepareButtons(List<Button> buttons, int expectedCount, bool isStandardButton)
        {
            int currentCount = buttons.Count;
            if (currentCount < expectedCount)
            {
                for (int i = currentCount; i < expectedCount; i += 1)
                {
                    var newButton = CreateNewButton(isStandardButton);
                    newButton.TabIndex = i + 1;
                    buttons.Add(newButton);
                    Controls.Add(newButton);                     
                }
            }
            else if (currentCount > expectedCount)
            {
                for (int i = expectedCount; i < currentCount; i++)
                {
                    Button removeButton = buttons[i];
                    Controls.Remove(removeButton);
                    removeButton.Dispose();
                }      
                buttons.RemoveRange(expectedCount, currentCount - expectedCount);
            }
        }

        private void PrepareHelpButton(bool show)
        {
            // Nothing is done when the button's presence already matches show.
            if ((_helpButton != null) == show) return;
            if (show)
            {
                // The 28×28 icon button is centred vertically; TabStop starts false and
                // UpdateVisibleAndTabIndex sets it later.
                var helpButton = new Button
                {
                    Size = new Size(28, 28),
                    Top = (Height - 28) / 2,
                    Anchor = AnchorStyles.Right,
                    Image = ActionAreaIcons.Help,
                    Cursor = Cursors.Hand,
                    TabStop = false,
                    Tag = StandardButtonType.Help
                };
                helpButton.Click += HandleStandardButtonClick;
                Controls.Add(helpButton);
                _helpButton = helpButton;
            }
            else
            {
                Controls.Remove(_helpButton);
                _helpButton.Dispose();
                _helpButton = null;
            }
        }

        private Button CreateNewButton(bool isStandardButton)
        {
            // Standard buttons anchor right and custom buttons anchor left, so resizing keeps each
            // group at its edge.
            var button = new Button
                {
                    Anchor = isStandardButton ? AnchorStyles.Right : AnchorStyles.Left,
                    Size = new Size(100, 28),
                };
            if (isStandardButton)
            {
                button.Click += HandleStandardButtonClick;
            }
            else
            {
                button.Click += HandleCustomButtonClick;
            }
            return button;
        }

        private void LayoutButtons()
        {
            LayoutStandardButtons();
            LayoutCustomButtons();
            UpdateVisibleAndTabIndex();
        }

        private void LayoutStandardButtons()
        {
            // Placement runs leftward from 10 px inside the right edge, with 10 px gaps. With
            // Width 800: help at 762, then Apply at 652, Cancel at 542 and Ok at 432, each 100 px
            // wide.
            int left = Width - 10;
            if (_helpButton != null)
            {
                _helpButton.Top = (Height - _helpButton.Height) / 2;
                _helpButton.Left = left - _helpButton.Width;
                left = _helpButton.Left - 10;
            }

            // NB: Layout in reverse order (from right to left) but from the least important to the most important control
            for (int i = _standardButtons.Count - 1; i >= 0; i--)
            {
                var button = _standardButtons[i];
                button.Top = (Height - button.Height) / 2;
                button.Left = left - button.Width;
                left = button.Left - 10;
            }
        }

        private void LayoutCustomButtons()
        {
            // Custom buttons start at x=10 and each follows the previous one's Right plus 10,
            // giving 10, 120, 230 and so on.
            int left = 10;
            foreach (var button in _customButtons)
            {
                button.Top = (Height - button.Height) / 2;
                button.Left = left;
                left = button.Right + 10;
            }
        }

        private void UpdateVisibleAndTabIndex()
        {
            int tabIndex = 1;
            // A custom button must end at least 30 px left of the leftmost standard button, or
            // else of the help button, or else of the right edge. With Width 800 and Ok at 432,
            // the limit is 402: buttons ending at 110, 220 and 330 show, and one ending at 440 is
            // hidden.
            int rightLimit = Width;
            if (_helpButton != null)
            {
                rightLimit = _helpButton.Left;
            }
            if (_standardButtons.Count > 0)
            {
                rightLimit = _standardButtons[0].Left;
            }
            rightLimit -= 30;
            foreach (var button in _customButtons)
            {
                button.Visible = button.Right <= rightLimit;
                button.TabStop = button.Visible;
                if (button.Visible) button.TabIndex = tabIndex++;
            }
            // Standard and help buttons must start right of x=10, so on a narrow control they are
            // hidden rather than pushed past the left edge. Tab order runs through the visible
            // custom buttons, then the standard buttons, then help.
            rightLimit = 10;
            foreach (var button in _standardButtons)
            {
                button.Visible = button.Left > rightLimit;
                button.TabStop = button.Visible;
                if (button.Visible) button.TabIndex = tabIndex++;
            }
            if (_helpButton != null)
            {
                _helpButton.Visible = _helpButton.Left > rightLimit;
                _helpButton.TabStop = _helpButton.Visible;
                if (_helpButton.Visible) _helpButton.TabIndex = tabIndex;
            }
        }

        /// <summary>
        /// The passed set is not used; the items are read again from the source and only the custom
        /// group is rebuilt before relayout.
        /// </summary>
        private void HandleApplicationSpecificActionItemSetChanged(FdtList<ApplicationSpecificActionItem> newActionItemSet)
        {
            if (InvokeRequired)
            {
                Invoke(new Action(() => HandleApplicationSpecificActionItemSetChanged(newActionItemSet)));
                return;
            }
            UpdateCustomActions();
            LayoutButtons();
        }

        private void HandleStandardActionItemSetChanged(FdtList<StandardActionItem> newActionItemSet)
        {
            if (InvokeRequired)
            {
                Invoke(new Action(() => HandleStandardActionItemSetChanged(newActionItemSet)));
                return;
            }
            // Same pattern as the custom handler, for the standard group.
            UpdateStandardActions();
            LayoutButtons();
        }

        private void HandleCustomButtonClick(object sender, EventArgs e)
        {
            if (_customActions == null) return;
            var button = (Button)sender;
            // Tag holds the item's ActionId, set in UpdateCustomActions, and is unboxed as int.
            var actionId = (int)button.Tag;
            _customActions.InvokeApplicationSpecificAction(actionId);
        }

        private void HandleStandardButtonClick(object sender, EventArgs e)
        {
            if (_standardActions == null) return;
            var button = (Button)sender;
            var buttonType = (StandardButtonType)button.Tag;
            // Apply invokes Ok only; Ok invokes Ok then Cancel; Cancel and Close both invoke
            // Cancel; Help invokes Help.
            switch (buttonType)
            {
                case StandardButtonType.Apply:
                    _standardActions.InvokeStandardAction(StandardActionId.Ok);
                    break;
                case StandardButtonType.Ok:
                    _standardActions.InvokeStandardAction(StandardActionId.Ok);
                    _standardActions.InvokeStandardAction(StandardActionId.Cancel);
                    break;
                case StandardButtonType.Cancel:
                    _standardActions.InvokeStandardAction(StandardActionId.Cancel);
                    break;
                case StandardButtonType.Close:
                    _standardActions.InvokeStandardAction(StandardActionId.Cancel);
                    break;
                case StandardButtonType.Help:
                    _standardActions.InvokeStandardAction(StandardActionId.Help);
                    break;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            
            // The control unsubscribes and drops both sources even when disposing is false, so the
            // sources no longer reference this control.
            UnregisterEvents();
            _standardActions = null;
            _customActions = null;

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.SuspendLayout();

            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Name = "ActionArea";
            
            this.ResumeLayout(false);
        }
    }
}
