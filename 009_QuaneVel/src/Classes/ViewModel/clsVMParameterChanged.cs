/*
 * View model for a yes/no prompt. The Yes and No commands only record IDYES or IDNO in
 * ReturnValue, and the Help command opens a page of the main language's help file.
 */
using QuaneVel;
using JALREFEN.Enumerations;
using PWUtil.WPF.Classes.General;
using PWUtil5;
using System;
using System.Windows.Forms;
using System.Windows.Input;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMParameterChanged : PWUtil.WPF.Classes.ViewModel.clsVMBaseUI
    {
        /// <summary>
        /// Stays IDCANCEL when the prompt is left without Yes or No.
        /// </summary>
        private QuaneVelEnumMessageReturn m_ReturnValue = QuaneVelEnumMessageReturn.IDCANCEL;

        public clsVMParameterChanged()
            : base()
        {
            CommandHelp = new clsCommand(CommandHelp_Action);
            CommandYes = new clsCommand(CommandYes_Action);
            CommandNo = new clsCommand(CommandNo_Action);
        }

        public System.Windows.Input.ICommand CommandHelp { get; private set; }

        public System.Windows.Input.ICommand CommandYes { get; private set; }

        public System.Windows.Input.ICommand CommandNo { get; private set; }

        public QuaneVelEnumMessageReturn ReturnValue
        {
            get
            {
                return m_ReturnValue;
            }
        }

        public override void CloseUI()
        {
        }

        protected override bool Dispose(bool disposing)
        {
            return base.Dispose(disposing);
        }

        /// <summary>
        /// Opens help only when clsHelp.CheckHelp passes. The file path joins the system
        /// information path with the main language's help file name, and no parent window is given.
        /// </summary>
        private void CommandHelp_Action(object parameter)
        {
            try
            {
                PWDebug.TraceIn();

                if (clsHelp.CheckHelp())
                {
                    Help.ShowHelp(null, PWApp.PWPO.SystemInformation.Path + PWApp.MainLanguage.Helpfile, "PWHandbuch4.htm#pgfId=48015");
                }

                PWDebug.TraceOut();
            }
            catch (Exception ex)
            {
                PWDebug.ShowException(ex);
            }
        }

        private void CommandNo_Action(object parameter)
        {
            m_ReturnValue = QuaneVelEnumMessageReturn.IDNO;
        }

        private void CommandYes_Action(object parameter)
        {
            m_ReturnValue = QuaneVelEnumMessageReturn.IDYES;
        }
    }
}
