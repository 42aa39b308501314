/*
 * Wraps a DTM menu item of a project node as a UI function, taking its caption from the item and
 * scaling its icon to 32 pixels. Running it asks the main UI to show the DTM view identified by
 * the item's UiTyp and UiTypInfo. Those same two values decide whether two such functions count as
 * equal.
 */
using JALREFEN.Classes;
using PWDC.Classes.States;
using PWDC.Classes.General;

namespace PWDC.Classes.Functions
{
    class clsFunctionNodeAction : clsFunction
    {
        private QuaneVelMenuItem m_MenuItem;

        public clsFunctionNodeAction(clsState state, clsStateMachine statemachine, QuaneVelMenuItem menuitem)
            : base(state, statemachine, enumFunctionType.UiFunction, menuitem.Caption, null)
        {
            m_MenuItem = menuitem;
            if(menuitem.Icon != null)
            {
                System.Drawing.Bitmap icon = menuitem.Icon.ToBitmap();
                // Only the width is checked: a 16x16 icon is scaled to 32x32, while a 32x48 icon
                // is kept as it is.
                if (icon.Width > 32 || icon.Width < 32)
                {
                    icon = clsGdiFunctions.ResizeImage(icon, 32, 32);
                }

                Image = icon;
            }
        }

        /// <summary>
        /// Equal only to another node-action function with the same UiTyp and UiTypInfo; caption,
        /// icon and instance are not compared.
        /// </summary>
        public override bool IsEqualFunction(clsFunction func)
        {
            bool equal = false;
            clsFunctionNodeAction func_ma = func as clsFunctionNodeAction;
            if (   func_ma != null
                && m_MenuItem.UiTyp == func_ma.MenuItem.UiTyp
                && m_MenuItem.UiTypInfo == func_ma.MenuItem.UiTypInfo)
            { 
                equal = true;
            }

            return equal;
        }

        protected override bool DoFunction()
        {
            // ShowDtmUi's result becomes the function's success value.
            return StateMachine.MainUi.ShowDtmUi(m_MenuItem.UiTyp, m_MenuItem.UiTypInfo);
        }


        public QuaneVelMenuItem MenuItem
        {
            get
            {
                return m_MenuItem;
            }
        }
    }
}
