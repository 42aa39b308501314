/*
 * Base for child content view models hosted by the fullscreen container. The host registers a
 * close function through SetCloseUICallback, and CloseUI calls it; with no function set, CloseUI
 * does nothing.
 */
using System;

namespace QuaneVel.Classes.ViewModel
{
    public abstract class clsVMUIChildContentBase : PWUtil.WPF.Classes.ViewModel.clsViewModelBase
    {
        /// <summary>
        /// Its bool result is ignored by CloseUI.
        /// </summary>
        private Func<bool> m_CloseUICallback = null;

        public clsVMUIChildContentBase()
            : base()
        {
        }

        public virtual System.String Caption
        {
            get
            {
                return "clsVMUIChildContentBase property Caption not set";
            }
        }

        protected override bool Dispose(bool disposing)
        {
            // Cleared so a disposed view model can no longer trigger its host's close.
            m_CloseUICallback = null;
            return base.Dispose(disposing);
        }

        public virtual void CloseUI()
        {
            if (m_CloseUICallback != null)
            {
                m_CloseUICallback();
            }
        }

        public void SetCloseUICallback(Func<bool> callback)
        {
            m_CloseUICallback = callback;
        }
    }
}
