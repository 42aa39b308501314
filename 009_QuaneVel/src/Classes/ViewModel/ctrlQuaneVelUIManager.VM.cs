/*
 * Wraps a hosted window control as a panel view model: the caller sets the control, its source
 * descriptor, UI type and info, and display type, and the view model derives captions, its hashkey
 * and flags from them. Such panels always join the window list and show a close button. A close
 * callback can be registered and is invoked once when the object is disposed.
 */
using QuaneVel.Classes.Data;
using QuaneVel.Controls;
using QuaneVel.Modules;
using JALREFEN;
using JALREFEN.Classes;
using JALREFEN.Constants;
using JALREFEN.Delegate;
using JALREFEN.Enumerations;
using JALREFEN.EventArgs;
using JALREFEN.Interfaces;
using System;
using System.Windows;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMQuaneVelUI : clsVMBaseUI
    {
        /// <summary>
        /// Callback supplied through SetCloseControlCallback; run on dispose.
        /// </summary>
        private Action m_CloseControl;
        private IQuaneVelWindow     m_PWCtrl = null;
        private IQuaneVelDescriptor m_Source = null;
        private QuaneVelEnumUserinterfaceType m_UiType;
        private string m_UiTypeInfo = "";
        private QuaneVelEnumWindowDisplayTyp m_WindowsDisplayTyp;
        public clsVMQuaneVelUI()
        {}

        protected override bool Dispose(bool disposing)
        {
            if (disposing)
            {
                // The field is cleared before invoking, so the callback runs at most once even if
                // it re-enters Dispose.
                var callback = m_CloseControl;
                m_CloseControl = null;
                callback?.Invoke();
            }

            // When disposing is false, the callback is dropped without being invoked.
            m_CloseControl = null;
            return base.Dispose(disposing);
        }

        public IQuaneVelWindow PWCtrl
        {
            get
            {
                return m_PWCtrl;
            }
            set
            {
                m_PWCtrl = value;
            }
        }

        public IQuaneVelDescriptor Source
        {
            get
            {
                return m_Source;
            }
            set
            {
                m_Source = value;
            }
        }
        public QuaneVelEnumUserinterfaceType UiType
        {
            get
            {
                return m_UiType;
            }
            set
            {
                m_UiType = value;
            }
        }
        public string UiTypeInfo
        {
            get
            {
                return m_UiTypeInfo;
            }
            set
            {
                m_UiTypeInfo = value;
            }
        }
        public QuaneVelEnumWindowDisplayTyp WindowDisplayTyp
        {
            get
            {
                return m_WindowsDisplayTyp;
            }
            set
            {
                m_WindowsDisplayTyp = value;
            }
        }


        public override bool AddToWindowList
        {
            get
            {
                return true;
            }
        }

        public override string AdvancedCaption
        {
            get 
            { 
                var caption = ""; 
                if (m_PWCtrl != null)
                {
                    caption = m_PWCtrl.Caption;
                }

                if (m_Source is IQuaneVelProjectNode projectnode)
                {
                    // Example: tag "P101", control caption "Trend" and suffix " (2)" give "P101
                    // Trend (2)"; sources that are not project nodes add no tag.
                    caption = projectnode.Tagname + " " + caption;
                }

                return caption + this.CaptionSuffix;
            }
        }

        public override string Caption
        {
            get 
            { 
                var caption = ""; 
                if (m_PWCtrl != null)
                {
                    caption = m_PWCtrl.Caption;
                }

                // Unlike AdvancedCaption, this leaves out the project node tag.
                return caption + this.CaptionSuffix; 
            }
        }

        public override bool CloseButtonVisible
        {
            get
            { 
                return true;
            }
        }

        public override string Hashkey
        {
            get 
            {
                // Two panels with the same source, UI type and type info produce the same key.
                return ctrlQuaneVelUI.GetHashkey(m_Source, m_UiType, m_UiTypeInfo);
            }
        }
        public override bool IsFormsUI
        {
            get
            {
                bool result = false;
                // Direct ctrlPWBase controls count as Forms UIs and an embedded container reports
                // its own flag; any other control, or none, counts as not Forms.
                if (m_PWCtrl is PWUtil5.ctrlPWBase)
                {
                    result = true;
                }
                else if (m_PWCtrl is ctrlEmbeddedWPFControlContainer ctrlEmbeddedWPFControlContainer)
                {
                    result = ctrlEmbeddedWPFControlContainer.IsFormsUI;
                }

                return result;
            }
        }

        public override bool IsMasterProjectNodeUI
        {
            get
            {
                // True only for panels whose display type is MasterNode.
                return m_WindowsDisplayTyp == QuaneVelEnumWindowDisplayTyp.MasterNode;
            }
        }

        /// <summary>
        /// Replaces any earlier callback; passing null clears it.
        /// </summary>
        public void SetCloseControlCallback(Action closecontrol)
        {
            m_CloseControl = closecontrol;
        }

        private void CommandCloseWindow_Action(PWUtil.WPF.Classes.Action.clsAction action)
        {
            // The action argument is ignored; the base close path runs, routing through CloseUI.
            this.CommandCloseUI_Action();
        }
    }
}
