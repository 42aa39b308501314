/*
 * Extends a catalogue entry for a communication device. It decides whether the device can be
 * scanned, and lists the catalogue devices that can sit beneath it. The state machine passed in is
 * kept only so that DeviceList can read the model's device list later.
 */
using System;
using System.Collections.Generic;

namespace PWDC.Classes.Data
{
    public class clsCatalogueItemCommunication : clsCatalogueItem
    {
        private clsStateMachine m_StateMachine;
        private List<clsCatalogueItem> m_DeviceList;

        /// <summary>
        /// Stays true unless the constructor finds the node has no DTM root path and no
        /// transformation file for any protocol it supports.
        /// </summary>
        public readonly Boolean Scanable = true;

        #region + Methods ...

        #region .  Public  .
        public clsCatalogueItemCommunication(JALREFEN.Interfaces.IQuaneVelCatalogueNode catnod, DataFile.clsDataFileCatalogueItem pwdcinfo, JALREFEN.Interfaces.IQuaneVelSystemInformation pwinf, clsStateMachine statemachine) : base(catnod, pwdcinfo)
        {
            this.m_StateMachine = statemachine;

            // A node with a root path stays scanable. Without one, it becomes scanable again only
            // if some supported protocol has either transformation file. A node with no supported
            // protocols stays false.
            if (string.IsNullOrEmpty(catnod.DtmRootPath))
            {
                this.Scanable = false;

                foreach (var item in catnod.SupportedProtocols)
                {
                    if (!string.IsNullOrEmpty(PWBaseAddin.TopologyScan.Classes.Actions.clsActionScanBase.GetFDT121XslTransformationFile(item.Id, pwinf)) ||
                        !string.IsNullOrEmpty(PWBaseAddin.TopologyScan.Classes.Actions.clsActionScanBase.GetFDT12XslTransformationFile(item.Id, pwinf)))
                    {
                        this.Scanable = true;
                        break;
                    }
                }
            }
        }
        /// <summary>
        /// Built on first read and cached, so later changes to the model's device list are not
        /// reflected.
        /// </summary>
        public List<clsCatalogueItem> DeviceList
        {
            get
            {
                if (this.m_DeviceList == null)
                {
                    // The sort key is name, vendor, version and DTM id joined by spaces, so the
                    // result is alphabetical by name first. SortedList.Add throws on a duplicate
                    // key.
                    System.Collections.Generic.SortedList<string, clsCatalogueItem> slist = new System.Collections.Generic.SortedList<string, clsCatalogueItem>();

                    foreach (var item in this.m_StateMachine.Model.CatalogueDeviceList)
                    {
                        Boolean compatible = false;
                        foreach (var item1 in this.CatalogueNode.SupportedProtocols)
                        {
                            foreach (var item2 in item.CatalogueNode.RequiredProtocols)
                            {
                                // A device is compatible if any of its required protocol ids
                                // equals any id this node supports. For example, supported {A, B}
                                // and required {B} match on B.
                                if (item1.Id == item2.Id)
                                {
                                    compatible = true;
                                    break;
                                }
                            }
                            if (compatible)
                                break;
                        }
                        if (compatible)
                            slist.Add(item.CatalogueNode.Name + " " + item.CatalogueNode.Vendor + " " + item.CatalogueNode.Version + " " + item.CatalogueNode.DTMId, item);
                    }
                    this.m_DeviceList = new List<clsCatalogueItem>(slist.Values);
                }

                return this.m_DeviceList;
            }
        }
        #endregion
        #endregion
    }
}
