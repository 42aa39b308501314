/*
 * Holds two small view models for progress windows. clsVMProgress exposes the title, progress text
 * and state text, each raising a change notice on every set. clsVMProgressInternal holds the
 * window resources and whether a cancel button is shown. CloseUI is empty in both.
 */
using System.Windows;
using JALREFEN.Interfaces;
using PWUtil5;

namespace QuaneVel.Classes.ViewModel
{
	public class clsVMProgress : clsVMBaseUI
    {
        //--------------------------------------------------------------------------------
        #region CONSTRUCTION
        //--------------------------------------------------------------------------------

        public clsVMProgress()
        {
        }

        
        protected override bool Dispose(bool disposing)
        {
            return base.Dispose(disposing);
        }
        #endregion
        //--------------------------------------------------------------------------------
        #region WPF PROPERTIES
        //--------------------------------------------------------------------------------

        public override void CloseUI()
        {
        }
        #endregion

        /// <summary>
        /// Default values shown until a caller sets the title and texts.
        /// </summary>
        private string m_Title = "QuaneVel";

        private string m_ProgressText = "";

        private string m_StateText = "Status";


        public string ProgressText
        {
            get { return m_ProgressText; }
            // There is no equality check, so every assignment raises the notice, and the same
            // holds for the other two setters.
            set { m_ProgressText = value;
                OnPropertyChanged("ProgressText"); }
        }

        public string StateText
        {
            get { return m_StateText; }
            set { m_StateText = value;
                OnPropertyChanged("StateText"); }
        }

        public string Title
        {
            get { return m_Title; }
            set
            {
                m_Title = value;
                OnPropertyChanged("Title"); }
        }


    }

    public class clsVMProgressInternal : clsVMBaseUI
    {
        //--------------------------------------------------------------------------------
        #region CONSTRUCTION
        //--------------------------------------------------------------------------------

        public clsVMProgressInternal(clsProgressWindowResources resources, bool iscancelbuttonvisible)
        {
            // A null argument is replaced by a newly constructed resource set, so Resources is
            // never null after construction.
            if (resources != null)
                Resources = resources;
            else
                Resources = new clsProgressWindowResources();
            IsCancelButtonVisible = iscancelbuttonvisible;
        }


        protected override bool Dispose(bool disposing)
        {
            return base.Dispose(disposing);
        }
        #endregion
        //--------------------------------------------------------------------------------
        #region WPF PROPERTIES
        //--------------------------------------------------------------------------------

        public override void CloseUI()
        {
        }
        #endregion

        /// <summary>
        /// Fixed at construction; the private setter is used only by the constructor.
        /// </summary>
        public bool IsCancelButtonVisible { get; private set; }

        public clsProgressWindowResources Resources { get; private set; }
    }
}
