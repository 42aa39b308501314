/*
 * Holds the main window's current content control and its view model, swapping them and exposing
 * the window style that content requests. SetMainCnt hides the old content before showing the new
 * one and notifies bindings; TryClose asks the kernel, then the content, and finally resets to a
 * new empty project inside a progress dialog. Progress and language changes are forwarded to the
 * current content when there is one.
 */
using QuaneVel.Controls;
using QuaneVel.Windows;
using JALREFEN.Intern.Interfaces;
using JALREFEN.Interfaces;
using PWUtil.Language.Classes;
using PWUtil5;
using System;
using System.Windows;
using System.Windows.Threading;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMWndMain : clsViewModelBase
    {
        private clsVMMainCnt m_VMMainCnt;
        private ctrlMainCnt m_MainContent;
        private Object m_LockObject = new object();
        /// <summary>
        /// Used while no content is set; SetMainCnt restores it when content is cleared.
        /// </summary>
        private WindowStyle m_WindowStyle = System.Windows.WindowStyle.SingleBorderWindow;
        
        public clsVMWndMain()
        {
        }

        public event EventHandler MainContentSet;

        public ctrlMainCnt MainContent
        {
            get { return this.m_MainContent; }
        }

        public WindowStyle WindowStyle
        {
            get { return this.m_WindowStyle; }
        }
        
        public void SetMainCnt(ctrlMainCnt maincnt)
        {
            if (this.m_VMMainCnt != null)
            {
                this.m_VMMainCnt.HideMainCnt();
            }

            this.m_MainContent = maincnt;

            if (this.m_MainContent != null)
            {
                // The new content's view model decides the window style, and it is shown only
                // after the fields point at it.
                this.m_VMMainCnt = this.m_MainContent.ViewModel;
                this.m_WindowStyle = this.m_VMMainCnt.ParentWindowStyle;
                this.m_VMMainCnt.ShowMainCnt();
            }
            else
            {
                this.m_VMMainCnt = null;
                this.m_WindowStyle = System.Windows.WindowStyle.SingleBorderWindow;
            }

            this.OnPropertyChanged("MainContent");
            this.OnPropertyChanged("WindowStyle");

            // Raised only for non-null content, after bindings were notified of both properties.
            if (this.m_MainContent != null)
            {
                this.MainContentSet?.Invoke(this, new EventArgs());
            }
        }
        
        public void SetProgress(IQuaneVelDescriptor desc, float progress)
        {
            if (this.m_VMMainCnt != null)
            {
                this.m_VMMainCnt.SetProgress(desc, progress);
            }
        }

        public bool TryClose()
        {
            // Each step runs only if the previous one agreed: kernel unload preparation first,
            // then the content's own TryClose.
            bool ReturnValue = ((IQuaneVelUIKernelInt)PWApp.PWPO).PrepareUnload();
            
            if (ReturnValue == true)
            {
                lock (this.m_LockObject)
                {
                    if (this.m_VMMainCnt != null)
                    {
                        ReturnValue = this.m_VMMainCnt.TryClose();
                    }
                }
            }

            if (ReturnValue == true)
            {
                // Starts a new empty project with save mode NEVER in a progress dialog; a null
                // dialog result counts as refusal, so closing proceeds only when the dialog
                // returns true.
                var Result = wpfProgressInternal.FactoryShowDialog((System.Windows.Application.Current as TorneRo.App).MainWindow, null, (args, callback, state) => PWApp.SOLRIRELAction.BeginNewProject(clsGuid.GetGuid(), "", JALREFEN.Enumerations.QuaneVelEnumSaveMode.NEVER, callback, state),
                ar => PWApp.SOLRIRELAction.EndNewProject(ar));

                if (Result != null)
                {
                    ReturnValue = (bool)Result;
                }
                else
                {
                    ReturnValue = false;
                }
            }

            return ReturnValue;
        }

        public override void SetLanguage(Language language)
        {
            base.SetLanguage(language);

            if (this.m_MainContent != null)
            {
                this.m_MainContent.SetLanguage(language);
            }
        }
    }
}
