/*
 * Uploads the model's selected device project node right away, with no confirmation. Unlike the
 * download function, it restores no previous selection itself and sets AutoResetFunction instead.
 */
using System.Collections.Generic;
using PWDC.Classes.General;
using PWDC.Classes.States;

namespace PWDC.Classes.Functions
{
    class clsFunctionUpload : clsFunction
    {
        public clsFunctionUpload(clsState state, clsStateMachine statemachine) 
            : base(state, statemachine, enumFunctionType.Upload, "Upload", PWDC.Properties.Resources.Upload) 
        {
            AutoResetFunction = true;
        }

        protected override bool DoFunction()
        {
            List<PWBaseAddin.BaseClasses.clsBaseAction> actions = new List<PWBaseAddin.BaseClasses.clsBaseAction>();
            actions.Add(new PWBaseAddin.ActionClasses.clsActionUploadNode(StateMachine.Addin, StateMachine.Model.SelectedDeviceProjectNode, false));

            StateMachine.Model.StartAction(Caption, actions);

            return true;
        }

        public override string Caption
        {
            get { return Addin.GetText(enumTextItem.Upload); }
        }
    }
}
