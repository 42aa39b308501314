/*
 * Holds the list of errors shown by the error state and keeps its UI in step with that list.
 * Errors are added on the UI thread, with calls from other threads passed over to it, and each
 * addition after construction shows the state UI again. Removing the last error makes the state
 * machine return to the previous state.
 */
using PWDC.Classes.Data;

using System;
using System.ComponentModel;

namespace PWDC.Classes.States {
    // =====================================================================================================
    /// <summary>
    ///  Fehler-Zustand
    /// </summary>
    class clsStateError : clsState {
        // -----------------------------------------------------------------------------------------------------
        private BindingList<clsErrorItem> m_ErrorList;
        /// <summary>
        /// False while the constructor adds the first error, so that error does not try to show the
        /// UI of a state that is still being built.
        /// </summary>
        private bool m_Initalized = false;


        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Konstruktor
        /// </summary>
        /// <param name="statemachine"></param>
        /// <param name="errortext"></param>
        /// <param name="errordesc"></param>
        public clsStateError(clsStateMachine statemachine, string errortext, string errordesc = "")
            : base(enumState.Error, statemachine) {
            m_ErrorList = new BindingList<clsErrorItem>();
            AddError(errortext, errordesc);
            m_Initalized = true;
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Fehler hinzufügen
        /// </summary>
        /// <param name="errortext"></param>
        /// <param name="errordesc"></param>
        public void AddError(string errortext, string errordesc = "") {
            // BeginInvoke posts the call to the UI thread and returns at once, so the caller does
            // not wait for the error to be added to the bound list.
            if (StateMachine.MainUi.InvokeRequired) {
                StateMachine.MainUi.BeginInvoke(new Action<string, string>(AddError), new object[] { errortext, errordesc });
            }
            else {
                // The BindingList notifies bound controls on Add, so this runs only on the UI
                // thread.
                m_ErrorList.Add(new clsErrorItem(errortext, errordesc));
                if (m_Initalized) {
                    StateMachine.MainUi.ShowStateUI(this, false);
                }
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Entfernt einen Fehler aus der Liste.
        ///  Wenn der Fehler der einzigste war, wird auf den vorigen Zustand zurück gesprungen
        /// </summary>
        /// <param name="item"></param>
        public void RemoveError(clsErrorItem item) {
            // Items not in the list are ignored. Only when the list becomes empty does the state
            // machine leave this state; for example, removing the single error from a list of one
            // forces the previous state.
            if (m_ErrorList.Contains(item)) {
                m_ErrorList.Remove(item);
                if (m_ErrorList.Count == 0) {
                    StateMachine.ForcePreviousState(this, false, true);
                }
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  Liefert die Liste aller Fehlereinträge
        /// </summary>
        public BindingList<clsErrorItem> ErrorList {
            get {
                return m_ErrorList;
            }
        }

        // -----------------------------------------------------------------------------------------------------
        /// <summary>
        ///  TyoeOf(UI)
        /// </summary>
        public override Type UIType {
            get {
                return typeof(PWDC.Controls.States.ctrlStateWpfError);
            }
        }
    }
}
