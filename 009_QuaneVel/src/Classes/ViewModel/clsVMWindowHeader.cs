/*
 * Drives the header button of a panel window: it shows a caption made from an optional node item
 * and the current panel view model, offers that panel's actions as a context menu, closes the
 * panel, and toggles an advanced view. SetUIViewModel attaches a panel; it copies the panel's
 * actions and refreshes the bound properties. The advanced-view choice is read from the registry
 * on construction (except in the designer) and written back whenever it changes, and it only
 * counts as on while a node item is set.
 */
using QuaneVel.Classes.Data;
using QuaneVel.Classes.Helper;
using QuaneVel.Controls;
using QuaneVel.Modules;
using PWUtil.Definition;
using PWUtil.Language.Classes;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.ViewModel;
using System;
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace QuaneVel.Classes.ViewModel
{
    /// <summary>
    /// Diese Klasse wird für das Drop Down Menu am Header-Knopf verwendet
    /// </summary>
    public class clsVMWindowHeader : clsViewModelBase
    {
        private clsVMNodeItem m_NodeItem;
        private clsVMBaseUI m_UIViewModel;
        private clsCommand m_CommandToggleAdvancedView;
        private clsCommand m_CommandClose;

        /// <summary>
        /// Stored preference; the effective value also depends on NodeItem, see AdvancedView.
        /// </summary>
        private bool m_AdvancedView = true;
        private ObservableCollection<clsAction> m_ActionList = new ObservableCollection<clsAction>();

        public clsVMWindowHeader()
        {
            m_CommandToggleAdvancedView = new clsCommand(CommandToggleAdvancedView_Action);
            CommandActionMenu = new clsCommand(CommandActionMenu_Action);
            m_CommandClose = new clsCommand(CommandClose_Action);

            if (!TorneRo.App.InDesignMode)
            {
                // Reads a per-type registry value with default "YES"; any text other than "YES",
                // compared case-insensitively, turns the advanced view off.
                m_AdvancedView = PWUtil5.clsRegistry.GetRegValueString(PWApp.PWPO.SystemInformation.KeySettings, GetType().Name, "", "AdvancedView", "YES").ToUpper() == "YES";
            }
            else
            {
                m_AdvancedView = true;
            }
        }

        public void SetUIViewModel(clsVMBaseUI viewmodel)
        {
            // The list is rebuilt from scratch, so passing null leaves it empty; later changes to
            // the panel's own ActionList are not picked up until this runs again.
            m_ActionList.Clear();
            if (viewmodel != null)
            {
                if (viewmodel.ActionList != null)
                {
                    foreach (var action in viewmodel.ActionList)
                    {
                        m_ActionList.Add(action);
                    }
                }
            }

            m_UIViewModel = viewmodel;

            OnPropertyChanged(nameof(this.ActionList));
            OnPropertyChanged(nameof(this.Caption));
            OnPropertyChanged(nameof(this.CloseButtonVisible));
        }

        public override void SetLanguage(Language language)
        {
            base.SetLanguage(language);

            OnPropertyChanged(nameof(this.Caption));
        }

        public ObservableCollection<clsAction> ActionList
        {
            get 
            { 
                return m_ActionList; 
            }
        }

        public bool AdvancedView
        {
            get
            {
                // Example: stored true but NodeItem null gives false, so the header shows the
                // simple view until a node item is set.
                return m_AdvancedView && (m_NodeItem != null);
            }
            set
            {
                if (m_AdvancedView != value)
                {
                    m_AdvancedView = value;
                    // Persists the new choice as "YES" or "NO" under the same key the constructor
                    // reads.
                    PWUtil5.clsRegistry.SetRegValue(PWApp.PWPO.SystemInformation.KeySettings, GetType().Name, "", "AdvancedView", m_AdvancedView?"YES":"NO");
                    OnPropertyChanged(nameof(this.AdvancedView));
                }
            }
        }

        public string Caption
        {
            get 
            {
                string caption = "";
                if (m_UIViewModel != null)
                {
                    caption = m_UIViewModel.Caption;
                }
                if (m_NodeItem != null)
                {
                    // Example: node caption "Pump" and panel caption "Trend" give "Pump Trend";
                    // with no panel the result is "Pump " with a trailing space.
                    caption = m_NodeItem.Caption + " " + caption;
                }

                return caption; 
            }
        }
 
        public bool CloseButtonVisible
        {
            get
            {
                bool result = false;
                if (m_UIViewModel != null)
                {
                    result = m_UIViewModel.CloseButtonVisible;
                }
                return result;
            }
        }

        public ICommand CommandActionMenu
        {
            get;
            private set;
        }

        public ICommand CommandClose
        {
            get 
            {
                return m_CommandClose;
            }
        }

        public ICommand CommandToggleAdvancedView
        {
            get { return m_CommandToggleAdvancedView; }
        }

        public clsVMNodeItem NodeItem
        {
            get
            {
                return m_NodeItem;
            }
            set
            {
                if (m_NodeItem != value)
                {
                    m_NodeItem = value;
                    OnPropertyChanged(nameof(this.NodeItem));
                    // AdvancedView and Caption are derived from NodeItem, so their bindings are
                    // refreshed as well.
                    OnPropertyChanged(nameof(this.AdvancedView));
                    OnPropertyChanged(nameof(this.Caption));
                }
            }
        }

        private void CommandActionMenu_Action(object parameter)
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                if (m_ActionList.Count > 0)
                {
                    // The command parameter must be the element to anchor on; otherwise, or when
                    // there are no actions, nothing opens.
                    if (parameter is UIElement element)
                    {
                        ContextMenu contextMenu = new ContextMenu();
                        foreach (var action in m_ActionList)
                        {
                            contextMenu.Items.Add(action.GetMenuItem(true));
                        }
                        // A fresh menu is built on each invocation and anchored to the clicked
                        // element before opening.
                        contextMenu.PlacementTarget = element;                     
                        contextMenu.IsOpen = true;
                    }
                }

                PWUtil5.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUtil5.PWDebug.ShowException(ex);
            }
        }

        private void CommandClose_Action()
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                // Does nothing when no panel has been attached.
                m_UIViewModel?.CloseUI();

                PWUtil5.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUtil5.PWDebug.ShowException(ex);
            }
        }

        private void CommandToggleAdvancedView_Action()
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                // Toggles through the effective getter: with no NodeItem it reads false and writes
                // true, so a stored true stays unchanged and a stored false becomes true.
                this.AdvancedView = !this.AdvancedView;

                PWUtil5.PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWUtil5.PWDebug.ShowException(ex);
            }
        }
    }
}
