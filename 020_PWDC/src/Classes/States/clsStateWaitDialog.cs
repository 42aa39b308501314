/*
 * Abstract base for modal states that show progress: a title, two status lines and a Cancel
 * command for a bound view. Each text setter raises a property change so the view updates. The
 * Cancel command calls the overridable OnCancel, which does nothing here and is where a derived
 * state stops its work.
 */
using PWDC.Classes.ViewModel;
using PWDC.Controls.States;

using System;
using System.Windows.Input;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Anzeige von Statusinformationen in einem UI
    /// </summary>
    public abstract class clsStateWaitDialog : clsState {
        // -----------------------------------------------------------------------------------------------------
        private PWDC.Classes.ViewModel.clsCommand m_CancelCommand;
        /// <summary>
        /// The texts start as empty strings, so the view shows blank text until a derived state
        /// sets them.
        /// </summary>
        private string m_StateText1 = "";
        private string m_StateText2 = "";
        private string m_Title = "";

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="state"></param>
        /// <param name="statemachine"></param>
        public clsStateWaitDialog(enumState state, clsStateMachine statemachine)
            : base(state, statemachine) {
            // Derived states may set StackState again after this constructor runs; the search
            // states, for instance, set it back to true.
            StackState = false;
            Modal = true;
            // The command is created once and exposed through CancelCommand for the view to bind.
            m_CancelCommand = new clsCommand(CancelButton_Click);
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Command für den Cancel-Button
        /// </summary>
        public ICommand CancelCommand {
            get {
                return m_CancelCommand;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Statustext 1
        /// </summary>
        public string StateText1 {
            get {
                return m_StateText1;
            }
            set {
                // Change notifications are raised on every assignment, even when the value is
                // unchanged, and on whichever thread sets the value.
                m_StateText1 = value;
                OnPropertyChanged("StateText1");
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Statustext 2
        /// </summary>
        public string StateText2 {
            get {
                return m_StateText2;
            }
            set {
                m_StateText2 = value;
                OnPropertyChanged("StateText2");
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Titel
        /// </summary>
        public string Title {
            get {
                return m_Title;
            }
            set {
                m_Title = value;
                OnPropertyChanged("Title");
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                // All wait-dialog states share this one view type unless a derived state overrides
                // it.
                return typeof(ctrlStateWpfWaitDialog);
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Wird beim Druck auf den Cancel-Button ausgelöst
        /// </summary>
        protected virtual void OnCancel() {
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Handler für den Cancel-Button
        /// </summary>
        private void CancelButton_Click() {
            // Any exception thrown by OnCancel is caught and discarded, so it does not propagate
            // out of the command handler.
            try {
                OnCancel();
            }
            catch {
            }
        }
    }
}
