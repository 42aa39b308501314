/*
 * Wraps a named, captioned command for the user interface and raises change notification when its
 * enabled state changes. The state machine is held only so that Caption can be looked up through
 * the add-in's language service. When the command runs, it calls the optional delegate given to
 * the constructor.
 */
using System;
using System.Windows.Media;
using System.Windows;
using System.Drawing;
using System.ComponentModel;

namespace PWDC.Classes.Actions
{
    public class clsAction : INotifyPropertyChanged
    {
        /// <summary>
        /// Read and written only through CancelFlag in this class, and changing it raises no
        /// notification.
        /// </summary>
        private bool m_CancelFlag = false;
        private System.Drawing.Bitmap m_Bitmap;
        private string m_Caption = "";
        private PWDC.Classes.ViewModel.clsCommand m_Command;
        private bool m_EnabledFlag = true;
        private string m_Name = "";
        protected readonly clsStateMachine StateMachine;
        private System.Action m_Action;
        private bool m_DefaultFlag = true;

        #region + Methods ...
        #region .  Public  .
        public clsAction(clsStateMachine statemachine, string name, string caption, System.Drawing.Bitmap bitmap = null, System.Action action = null)
        {
            this.StateMachine = statemachine;

            this.m_Name = name;
            // Strips every ampersand, so "&Open" is stored as "Open". This is the caption passed
            // to the language lookup.
            this.m_Caption = caption.Replace("&", "");
            this.m_Bitmap = bitmap;
            this.m_Action = action;

            // The command always targets Command_Action, so it can run even when no delegate was
            // supplied.
            this.m_Command = new PWDC.Classes.ViewModel.clsCommand(Command_Action);
        }

        public bool CancelFlag
        {
            get
            {
                return this.m_CancelFlag;
            }
            set
            {
                this.m_CancelFlag = value;
            }
        }

        public string Caption
        {
            get
            {
                // Looked up again on each read, keyed by the section "clsAction" and the action
                // name, with the stripped caption as the third argument. Nothing is cached and no
                // notification is raised.
                return this.StateMachine.Addin.MainLanguage.GetString("clsAction", this.m_Name, this.m_Caption);

            }
        }

        public System.Windows.Input.ICommand Command
        {
            get
            {
                return this.m_Command;
            }
        }

        /// <summary>
        /// Always true, because the field has no setter and nothing in this class changes it.
        /// </summary>
        public bool DefaultFlag
        {
            get
            {
                return this.m_DefaultFlag;
            }
        }


        public bool EnabledFlag
        {
            get
            {
                return this.m_EnabledFlag;
            }
            set
            {
                // Raises PropertyChanged only on a real change, so setting the same value again
                // stays silent.
                if (this.m_EnabledFlag != value)
                {
                    this.m_EnabledFlag = value;
                    this.OnPropertyChanged("EnabledFlag");
                }
            }
        }

        public System.Drawing.Bitmap Image
        {
            get
            {
                return this.m_Bitmap;
            }
            set
            {
                // Unlike EnabledFlag, replacing the bitmap raises no PropertyChanged, so bound
                // views do not refresh.
                this.m_Bitmap = value;
            }
        }

        public string Name
        {
            get
            {
                return this.m_Name;
            }
        }

        /// <summary>
        /// Does nothing when the constructor got no delegate, so running the command is then a
        /// no-op.
        /// </summary>
        private void Command_Action()
        {
            if (this.m_Action != null)
            {
                this.m_Action();
            }
        }
        #endregion
        #region .  Protected  .
        protected void OnPropertyChanged(string propertyName)
        {
            if (this.PropertyChanged != null)
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion
        #endregion
        #region IPropertyChanged Members

        public event PropertyChangedEventHandler PropertyChanged;
        #endregion
    }
}
