/*
 * Lists the application's open windows as item view models, optionally narrowed to those belonging
 * to a selected project node. It subscribes to the App's window list on construction and rebuilds
 * its items whenever a window is removed, closing itself once nothing is left. Closing
 * unsubscribes, disposes the items and passes the current filter node to
 * clsQuaneVelHelpers.SetSelectedProjectNode.
 */
using QuaneVel.Controls;
using QuaneVel.Modules;
using JALREFEN.Interfaces;
using PWUtil.Language.Classes;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Windows;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMWindowListUI : clsVMBaseUI
    {
        private const string CLNGSECTION = "ctrlWindowListUI";
        private const string CDEF_CAPTION = "Window list";
        public const string CUIHASHKEY = "WINDOWLIST";

        private string m_Caption = CDEF_CAPTION;

        private IQuaneVelProjectNode m_SelectedNode = null;
        /// <summary>
        /// Kept so CloseUI can detach exactly the delegate that was attached.
        /// </summary>
        private NotifyCollectionChangedEventHandler m_NotifyCollectionChangedCallback;

        public clsVMWindowListUI()
        {
            m_NotifyCollectionChangedCallback = WindowList_CollectionChanged;
            ((TorneRo.App)Application.Current).WindowList.CollectionChanged += m_NotifyCollectionChangedCallback;

            // Starts unfiltered, showing every window in the App's list.
            SetSelectedProjectNodeFilter(null);
        }

        public override string Caption
        {
            get
            {
                return m_Caption;
            }
        }

        public override bool CloseButtonVisible
        {
            get
            {
                return true;
            }
        }

        public override string Hashkey
        {
            get
            {
                return CUIHASHKEY;
            }
        }

        public ObservableCollection<clsVMWindowListItem> WindowList
        {
            get;
            private set;
        }
        #region UI
        public override ctrlBaseUIWpf UI
        {
            get
            {
                if (base.UI == null)
                {
                    // The control is created on first access and kept via SetUI.
                    SetUI(new ctrlWindowListUI(this));
                }
                return base.UI;
            }
        }
        #endregion


        public override void CloseUI()
        {
            base.CloseUI();

            ((TorneRo.App)Application.Current).WindowList.CollectionChanged -= m_NotifyCollectionChangedCallback;

            // Item wrappers are disposed here because the list itself is not rebuilt after
            // closing.
            if (this.WindowList != null)
            {
                foreach (var viewmodel in this.WindowList)
                {
                    viewmodel.Dispose();
                }
            }
            // Hands the filter node, which may be null, to the helper on close.
            QuaneVel.Classes.Helper.clsQuaneVelHelpers.SetSelectedProjectNode(m_SelectedNode);

        }

        public override void SetLanguage(Language language)
        {
            base.SetLanguage(language);

            // Caption comes from the language resource, falling back to "Window list".
            m_Caption = language.GetString(CLNGSECTION, CLNGSECTION, CDEF_CAPTION);

            OnPropertyChanged(nameof(this.Caption));
        }

        public void SetSelectedProjectNodeFilter(IQuaneVelProjectNode selectednode)
        {
            m_SelectedNode = selectednode;

            ObservableCollection<clsVMBaseUI> filteredwindows = null;

            if (m_SelectedNode == null)
            {
                filteredwindows = ((TorneRo.App)Application.Current).WindowList;
            }
            else
            {
                // With a node set, the window list is obtained through GetFilteredWindowList
                // instead of being used directly.
                filteredwindows = ((TorneRo.App)Application.Current).GetFilteredWindowList(m_SelectedNode, true);
            }

            ObservableCollection<clsVMWindowListItem> viewmodels = new ObservableCollection<clsVMWindowListItem>();

            foreach (var window in filteredwindows)
            {
                viewmodels.Add(new clsVMWindowListItem(window));
            }

            // Old items are disposed only after the replacement list is built, then the property
            // is swapped and announced.
            if (this.WindowList != null)
            {
                foreach (var viewmodel in this.WindowList)
                {
                    viewmodel.Dispose();
                }
            }

            this.WindowList = viewmodels;

            OnPropertyChanged(nameof(this.WindowList));
        }

        private void WindowList_CollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // Only removals trigger a rebuild; added windows appear the next time the filter is
            // applied.
            if (e.Action == NotifyCollectionChangedAction.Remove)
            {
                //ggf war Control entfernt worden -> Liste refreshen
                this.SetSelectedProjectNodeFilter(m_SelectedNode);

                // An emptied list closes this panel, which also unsubscribes this handler.
                if (this.WindowList.Count == 0)
                {
                    this.CloseUI();
                }
            }
        }
    }
}
