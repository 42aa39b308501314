/*
 * Filters a device catalogue down to the entries that may be added under a given parent project
 * node, and closes the dialog once one is selected. The base catalogue view model passes all
 * entries to GetCatalogueAllList; this override keeps only visible nodes whose protocols fit the
 * parent, or, with no parent, standalone devices. The add command itself only invokes the close
 * callback supplied by the caller, and only when an item is selected.
 */
using JALREFEN.Interfaces;
using PWUtil.WPF.Classes.General;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil.WPF.Interfaces;
using System;
using System.Collections.Generic;
using System.Windows.Input;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMSelectCatalogueNodeUI : clsVMDeviceCatalogBase
    {
        /// <summary>
        /// Passed to the base constructor and returned by Hashkey, so both identify this UI by the
        /// same key.
        /// </summary>
        public const string CUIHASHKEY = "ADDDEVICE";

        private clsCommand m_CommandAddDevice;
        private IQuaneVelProjectNode m_ParentProjectNode;
        private string m_Caption = "Select device";
        private Action m_CloseUi;

        public clsVMSelectCatalogueNodeUI(ICatalogueItemUI catalogueitemui, IQuaneVelProjectNode parentprojectnode, Action closeui) : base(catalogueitemui, null, false, clsVMSelectCatalogueNodeUI.CUIHASHKEY)
        {
            this.m_ParentProjectNode = parentprojectnode;
            this.m_CloseUi = closeui;

            this.m_CommandAddDevice = new clsCommand(this.CommandAddDevice_Action);
        }
        
        public override string Caption
        {
            get { return this.m_Caption; }
        }
        public override bool CloseButtonVisible
        {
            get
            {
                return false;
            }
        }

        public ICommand CommandAddDevice
        {
            get { return this.m_CommandAddDevice; }
        }

        public override string Hashkey
        {
            get { return clsVMSelectCatalogueNodeUI.CUIHASHKEY; }
        }

        public override bool IsMasterProjectNodeUI
        {
            get
            {
                return true;
            }
        }

        /// <summary>
        /// Builds a new list and leaves the input untouched; invisible nodes are always dropped.
        /// </summary>
        protected override List<clsVMCatalogueNodeItem> GetCatalogueAllList(List<clsVMCatalogueNodeItem> list)
        {
            List<clsVMCatalogueNodeItem> ListOut = new List<clsVMCatalogueNodeItem>();
            
            foreach (clsVMCatalogueNodeItem Vm in list)
            {
                bool MatchingProtocol = Vm.CatalogueNode.Visible;

                if (MatchingProtocol == true)
                {
                    if (this.m_ParentProjectNode != null)
                    {
                        // With a parent, a node is kept only if one of its required protocol Ids
                        // equals one of the parent's supported Ids: parent {A,B} and a node
                        // requiring {B,C} match on B. A node with no required protocols never
                        // matches here, and a parent without a catalogue object excludes every
                        // node.
                        MatchingProtocol = false;

                        if (this.m_ParentProjectNode.CatalogueObject != null)
                        {
                            //Find a match in both nodes
                            foreach (JALREFEN.Classes.QuaneVelProtocol ParentProtocol in this.m_ParentProjectNode.CatalogueObject.SupportedProtocols)
                            {
                                foreach (JALREFEN.Classes.QuaneVelProtocol DdProtocol in Vm.CatalogueNode.RequiredProtocols)
                                {
                                    if (ParentProtocol.Id == DdProtocol.Id)
                                    {
                                        MatchingProtocol = true;
                                        break;
                                    }
                                }

                                // Ends the outer loop as well once the inner loop found a match.
                                if (MatchingProtocol == true)
                                {
                                    break;
                                }
                            }
                        }
                    }
                    else
                    {
                        //The device is only then displayed if the device has at least one supported protocol and has no required protocol
                        MatchingProtocol = Vm.CatalogueNode.RequiredProtocols.Count == 0 && Vm.CatalogueNode.SupportedProtocols.Count > 0;
                    }
                }

                if (MatchingProtocol == true)
                {
                    ListOut.Add(Vm);
                }
            }

            return ListOut;
        }

        private void CommandAddDevice_Action()
        {
            try
            {
                PWUtil5.PWDebug.TraceIn();

                // Without a selection the command does nothing and the dialog stays open.
                if (this.SelectedItem != null)
                {
                    this.m_CloseUi();
                }

                PWUtil5.PWDebug.TraceOut(null);
            }
            catch (Exception e)
            {
                PWUtil5.PWDebug.ShowException(e);
            }
        }
    }
}
