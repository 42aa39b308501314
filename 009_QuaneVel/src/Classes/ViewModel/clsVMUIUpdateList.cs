/*
 * Lists the updates for installed catalogue entries. When an update manager exists, each package
 * from the manager's package list is kept if its Id matches the update package of some installed
 * catalogue node, in the package list's order. Without an update manager or without packages,
 * UpdateList stays empty.
 */
using QuaneVel.Classes.Actions;
using QuaneVel.Classes.Data;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.Struct;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Classes.General;
using QuaneVel.Classes.Helper;
using TorneRo;
using PWUtil.Language.Classes;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil5;
using System;
using System.Collections.Generic;
using System.Windows;

namespace QuaneVel.Classes.ViewModel
{
    public class clsVMUIUpdateList : clsVMUIChildContentBase
    {
        public clsVMUIUpdateList()
            : base()
        {
            App myapp = (App)Application.Current;

            UpdateList = new List<clsVMStartupUiUpdateItem>();

            if (PWApp.SOLRIREL.UpdateManager != null)
            {
                List<clsVMCatalogueNodeItem> catnodelist = myapp.GetCatalogueList();
                // The update manager is cast to IQuaneVelUpdateManager2 to reach
                // UpdatePackageList.
                System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelUpdatePackage> pkglist = ((IQuaneVelUpdateManager2)PWApp.SOLRIREL.UpdateManager).UpdatePackageList;

                // Installed nodes are gathered first so packages are matched against those alone.
                List<clsVMCatalogueNodeItem> installedcat = new List<clsVMCatalogueNodeItem>();
                foreach (clsVMCatalogueNodeItem node in catnodelist)
                {
                    if (node.InstallState == PWUtil.WPF.Classes.ViewModel.enumCatalogueNodeInstallState.Installed)
                    {
                        installedcat.Add(node);
                    }
                }

                if (pkglist != null && pkglist.Count > 0)
                {
                    // Example: packages A, B and C with installed nodes for A and C give update
                    // items for A and C, in that order. A package matched by several nodes is
                    // still added once, because the search breaks at the first match.
                    foreach (IQuaneVelUpdatePackage pkg in pkglist)
                    {
                        bool found = false;
                        foreach (clsVMCatalogueNodeItem nvm in installedcat)
                        {
                            if (nvm.UpdateCatalogueNode.UpdatePackage.Id == pkg.Id)
                            {
                                found = true;
                                break;
                            }
                        }
                        if (found)
                        {
                            UpdateList.Add(new clsVMStartupUiUpdateItem(pkg));
                        }
                    }
                }
            }
        }

        public override System.String Caption
        {
            get
            {
                // Localized caption with an English fallback.
                return ((App)Application.Current).MainLanguage.GetString("ctrlUIUpdateList", "ctrlUIUpdateList", "Available new updates");
            }
        }

        public List<clsVMStartupUiUpdateItem> UpdateList { get; private set; }
    }
}
