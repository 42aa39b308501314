using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interop;

using QuaneVel.Classes.View;
using PWUtil5;
using JALREFEN.Interfaces;
using JALREFEN.Attributes;
using QuaneVel;
using System.Windows.Controls.Primitives;
using System.Windows.Resources;
using QuaneVel.Interfaces;
using DevExpress.Xpf.Docking;
using JALREFEN.EventArgs;




namespace QuaneVel.Classes.ViewModel
{
    /// <summary>
    /// in this class is contains the content for main window which is declared in AddIn
    /// 
    /// </summary>
    public class clsVMMainCntExclusivAddin : clsVMMainCnt, IChildWindow
    {
        #region private field

        /// <summary>
        /// Child content as defined in Addin project
        /// </summary>
        private UserControl m_ChildCtrl;

        /// <summary>
        /// flag if QuaneVel shall be closed
        /// </summary>
        private bool m_ExitAppFlag;

        /// <summary>
        /// EventHandler for UI Unload event
        /// </summary>
        private EventHandler<QuaneVelEventActionBaseArgs> m_WndUnloadDlgt;

        /// <summary>
        /// internal property do show if we have seamless mode
        /// </summary>
        private System.Windows.WindowStyle m_ParentWindowStyle;

        /// <summary>
        /// true if progress bar for add-in communication should be enabled
        /// </summary>
        private bool m_ProgressEnabled = true;


        #endregion

        #region constructor / destructor

        /// <summary>
        /// constructor with flag to indicate seamlessmode
        /// </summary>
        public clsVMMainCntExclusivAddin(bool seamlessmode)
            : base()
        {
            // Seamless mode never assigns the field, so it keeps the enum default WindowStyle.None
            // and the parent window shows no border.
            if(!seamlessmode)
            {
                this.m_ParentWindowStyle = System.Windows.WindowStyle.SingleBorderWindow;
            }
            // The handler is kept in a field so the same delegate instance can be used for both
            // attaching and detaching.
            this.m_WndUnloadDlgt = this.Wnd_UnloadEvent;
        }
        #endregion

        #region protected methods

        /// <summary>
        /// Dispose Behavior for this ViewModel
        /// </summary>
        /// <requirements>
        /// <link ref="#173926ffb97743859df67e7ef0d14f1e" rev="1" type="Desc">Disposing Handling V6</link>
        /// <link ref="#05c4a08dfba54d18a4f1ed8cb48c0dae" rev="1" type="Desc">SC: Decide on dispose concept in project development group</link>
        /// </requirements>
        protected override bool Dispose(bool disposing)
        {
            // Only an explicit dispose releases the add-in's view model; the finalizer path leaves
            // managed objects alone.
            if (disposing)
            {
                // Child controls not derived from ctrlBaseUIChildContentWpf carry no view model to
                // free here.
                var ctrlbase = m_ChildCtrl as Controls.ctrlBaseUIChildContentWpf;

                // A child that was already closed leaves m_ChildCtrl null, so nothing is disposed
                // for it.
                if (null != ctrlbase && ctrlbase.ViewModel != null)
                {
                    ((clsBase)ctrlbase.ViewModel).Dispose();
                }
            }

            // Base disposal runs after the child view model, whether or not disposing is set.
            return base.Dispose(disposing);
        }

        #endregion

        #region propertys

        /// <summary>
        /// internal property do show if we have seamless mode
        /// </summary>
        public override System.Windows.WindowStyle ParentWindowStyle
        {
            get
            {
                return this.m_ParentWindowStyle;
            }
        }

        /// <summary>
        /// the child content to be set
        /// </summary>
        public System.Windows.Controls.UserControl ChildCtrl
        {
            get
            {
                return this.m_ChildCtrl;
            }
        }


        /// <summary>
        /// flag if QuaneVel shall be closed
        /// </summary>
        public bool ExitAppFlag
        {
            get
            {
                return this.m_ExitAppFlag;
            }
        }

        /// <summary>
        /// event handler for Unload event of UI
        /// </summary>
        void Wnd_UnloadEvent(object sender, QuaneVelEventActionBaseArgs e)
        {

        }

        /// <summary>
        /// Starts as true, so the progress bar is enabled until someone turns it off.
        /// </summary>
        public bool ProgressEnabled
        {
            get
            {
                return this.m_ProgressEnabled;
            }
            set
            {
                this.m_ProgressEnabled = value;
            }
        }

        #endregion


        #region IChildWindow Members

        /// <summary>
        /// Both arguments are ignored; any close request removes the single exclusive child.
        /// </summary>
        public void CloseUi(string hashkey, clsVMBaseUI viewmodel)
        {
            // No property change is raised here, so a bound view keeps showing the old control
            // until ChildCtrl is raised again.
            m_ChildCtrl = null;
        }

        public void ShowUi(clsVMBaseUI uiviewmodel, JALREFEN.Interfaces.IQuaneVelProjectNode projectnode = null)
        {
            // Replaces any previous child without disposing it; uiviewmodel must not be null.
            this.m_ChildCtrl = uiviewmodel.UI;
            this.OnPropertyChanged("ChildCtrl");
        }
        #endregion




    }

}
