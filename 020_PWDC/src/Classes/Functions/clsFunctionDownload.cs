/*
 * Downloads the model's selected device project node after the user confirms it in a Yes/No
 * message box. DoFunction only shows the box and returns true at once, and the chosen action runs
 * later. Both answers restore the previously selected function, so this function does not stay
 * selected.
 */
using System;
using System.Collections.Generic;
using PWDC.Classes.States;
using PWDC.Classes.General;

namespace PWDC.Classes.Functions
{
    class clsFunctionDownload : clsFunction
    {
        public clsFunctionDownload(clsState state, clsStateMachine statemachine) 
            : base(state, statemachine, enumFunctionType.Download, "Download", PWDC.Properties.Resources.Download)
        {

        }

        protected override bool DoFunction()
        {
            // Yes path: queues a single download action under the localized caption, then restores
            // the previous function.
            Action action_doit = new Action(
                () =>
                {
                    List<PWBaseAddin.BaseClasses.clsBaseAction> actions = new List<PWBaseAddin.BaseClasses.clsBaseAction>();
                    actions.Add(new PWBaseAddin.ActionClasses.clsActionDownloadNode(StateMachine.Addin, StateMachine.Model.SelectedDeviceProjectNode, false));

                    StateMachine.Model.StartAction(Caption, actions);
                    State.SelectedFunction = PrevFunction;
                }
                );

            // No path: nothing is started; only the previous selection is restored.
            Action action_abort = new Action(
                () =>
                {
                    State.SelectedFunction = PrevFunction;
                }
                );


            StateMachine.MainUi.MessageBox(Addin.GetText(enumTextItem.MsgStartDownload), 
                                           Interfaces.enumMsgBoxButtons.YesNo, 
                                           new Action[] { action_doit, action_abort });
            
            return true;
        }

        /// <summary>
        /// The localized text, not the constructor's "Download", is what names the function and the
        /// started action.
        /// </summary>
        public override string Caption
        {
            get { return Addin.GetText(enumTextItem.Download); }
        }
    }
}
