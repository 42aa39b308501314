/*
 * Drives the device catalogue administration screen in one of two modes, chosen by the update
 * package passed in. With no package it works on the installed catalogue: add-in admin functions
 * are loaded, refresh is allowed, and closing or the save command writes each catalogue entry's
 * visibility. With a package it shows that package's content, and the install command installs it
 * through the first listed entry. IsEnabled is true only for PWADMIN users.
 */
using PWUtil.WPF.Classes.General;
using System;
using System.Collections.Generic;
using PWUtil.WPF.Classes.ViewModel;
using System.Windows.Input;
using PWUtil5;
using PWUtil.WPF.Classes.Action;
using System.Windows;
using JALREFEN.Interfaces;
using System.Windows.Controls;
using PWUtil.WPF;
using QuaneVel.BlueCtrl;
using QuaneVel.ManufacturerUpdate;
using QuaneVel.Classes.CatalogueProvider.FdtCatalogueProvider;
using QuaneVel.Interfaces;
using JALREFEN.Enumerations;

namespace QuaneVel.Classes.ViewModel
{
  public class clsVMDeviceCatalogAdmin : clsVMDeviceCatalogBase
  {
    public const string CHASHKEY = "####CATALOGUEADMIN####";

    private const string CLNGSECTION = "ctrlUIDeviceCatalogueAdmin";

    /// <summary>
    /// The base receives true and CHASHKEY only when no package is given; package views get false
    /// and an empty hashkey.
    /// </summary>
    public clsVMDeviceCatalogAdmin(PWUtil.WPF.Interfaces.ICatalogueItemUI catalogueitemui,
                                   IQuaneVelUpdatePackage updatepackage)
      : base(catalogueitemui, updatepackage, (updatepackage == null), (updatepackage == null) ? CHASHKEY : "")

    {
      this.CommandAddinActionMenu = new clsCommand(CommandAddinActionMenu_Action);
      this.CommandInstallPackage = new clsCommand(CommandInstallPackage_Action);
      this.CommandSaveVisibleState = new clsCommand(CommandSaveVisibleState_Action);

      // AddinActionList stays null for package views.
      if (updatepackage == null)
        this.AddinActionList = clsQuaneVelFunctionHelper.GetDeviceCatalogueAdminFunctionList(PWApp.PWPO);

      IsEnabled = PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.PWADMIN);

      this.IsRefreshCatalogueAllowed = updatepackage == null;
    }

    public List<clsAction> AddinActionList { get; private set; }
    
    public override string Caption
    {
      get 
      {
        if (this.UpdatePackage == null)
        {
          return PWApp.App.MainLanguage.GetString(CLNGSECTION, CLNGSECTION, "Device catalogue administration");
        }
        else
        {
          // The package name is passed to fill the <%s1> placeholder of the localized text.
          return PWApp.App.MainLanguage.GetString(CLNGSECTION, "lblUpdatePackage", "Update package <%s1>", new string[] { this.UpdatePackage.Name });
        }
      }
    }

    public ICommand CommandAddinActionMenu { get; private set; }
   
    public ICommand CommandInstallPackage { get; private set; }

    public ICommand CommandSaveVisibleState { get; private set; }

    public override string Hashkey { get { return CHASHKEY; } }

    public bool IsEnabled { get; private set; }

    /// <summary>
    /// Unlike the add-device panel, hidden entries stay listed here, and only private entries are
    /// dropped.
    /// </summary>
    protected override List<clsVMCatalogueNodeItem> GetCatalogueAllList(List<clsVMCatalogueNodeItem> list)
    {
      List<clsVMCatalogueNodeItem> iOutList = new List<clsVMCatalogueNodeItem>();
      foreach (clsVMCatalogueNodeItem iItem in list)
      {
        if ((iItem.CatalogueNode.PrivateNode == false))
        {
          iOutList.Add(iItem);
        }
      }
      return iOutList;
    }

    /// <summary>
    /// Visibility is saved only when the base class agrees to close, so a cancelled close writes
    /// nothing.
    /// </summary>
    public override bool PrepareCloseUI()
    {
      bool iRetVal = base.PrepareCloseUI();
      if (iRetVal == true)
      {
        SaveVisible();
      }
      return iRetVal;
    }

    private void SaveVisible()
    {
      if (this.UpdatePackage == null)
      {
        // Works on the application-wide catalogue list rather than this view's filtered
        // CatalogueList.
        foreach (clsVMCatalogueNodeItem iItem in PWApp.App.GetCatalogueList())
        {
          iItem.SaveVisible();
        }
      }
    }
    #region Command handler ================================================

    private void CommandSaveVisibleState_Action()
    {
      try
      {
        PWDebug.TraceIn();
        SaveVisible();
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }

    }
    private void CommandAddinActionMenu_Action(object parameter)
    {
      try
      {
        PWDebug.TraceIn();
        // The menu is built fresh on each click from AddinActionList and opened at the clicked
        // element. With no actions, nothing appears.
        if (this.AddinActionList.Count > 0)
        {
          UIElement iUIElement = parameter as UIElement;
          if (iUIElement != null)
          {
            ContextMenu iContextMenu = new ContextMenu();
            foreach (clsAction iAction in this.AddinActionList)
            {
              iContextMenu.Items.Add(iAction.GetMenuItem());
            }

            iContextMenu.PlacementTarget = iUIElement;
            iContextMenu.IsOpen = true;
          }
        }
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void CommandInstallPackage_Action(object parameter)
    {
      try
      {
        PWDebug.TraceIn();
        // Installation goes through the first entry of CatalogueList, and an empty list does
        // nothing.
        if (this.CatalogueList.Count > 0)
        {
          this.CatalogueList[0].InstallUpdatePackage();
        }
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }


    #endregion
  }
}
