/*
 * Serves as the abstract base for main-content view models. It holds the ctrlMainCnt they drive
 * and supplies a shared help menu. Close requests go through TryClose to the control's
 * PrepareClose. AddAddinMenus gathers the menu entries that loaded add-ins offer for a menu type.
 * The help command uses it to append add-in HELP entries after Contents and About, and clicks on
 * add-in entries are routed back to their add-in through Action_AddinMenu. The virtual progress
 * and show/hide hooks do nothing here.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using PWUtil.WPF.Classes.General;
using System.Windows.Input;
using QuaneVel.Controls;
using System.Windows.Controls;
using PWUtil.Language.Classes;
using JALREFEN.Interfaces;
using System.Windows;
using JALREFEN.Classes;
using JALREFEN.EventArgs;
using JALREFEN.Enumerations;
using PWUtil.WPF.Classes.Action;
using PWUtil.WPF.Windows;
using QuaneVel.Classes.Helper;
using System.Windows.Threading;

namespace QuaneVel.Classes.ViewModel
{
  public abstract class clsVMMainCnt : clsViewModelBase
  {
    private const string CLNGSECTION = "ctrlMainCnt";
    
    public clsVMMainCnt()
    {
      this.CommandHelp = new clsCommand(CommandHelp_Action);
    }

    public virtual void SetMainCntCtrl(ctrlMainCnt maincntctrl)
    {
      this.MainCntCtrl = maincntctrl;
    }

    /// <summary>
    /// Without an attached control, the close is always allowed.
    /// </summary>
    public virtual bool TryClose()
    {
      bool iRetVal = true;
      if (this.MainCntCtrl != null)
      {
        iRetVal = this.MainCntCtrl.PrepareClose();
      }
      return iRetVal;
    }

    public ICommand CommandHelp { get; private set; }
    
    public ctrlMainCnt MainCntCtrl { get; private set; }

    public virtual WindowStyle ParentWindowStyle { get { return WindowStyle.SingleBorderWindow; } }

    /// <summary>
    /// Entries from all add-ins are collected first, sorted together with clsMenuItemSorter, and
    /// then appended after any items already in the collection. When no add-in offers entries, the
    /// collection is left unchanged.
    /// </summary>
    protected void AddAddinMenus(ItemCollection items, QuaneVelEnumMenuTyp typ)
    {
      List<MenuItem> iMenuItemList = new List<MenuItem>();


      foreach (clsAddinWrapper iAddinWrapper in PWApp.AddinWrapperList)
      {
        // A null or empty list from an add-in is skipped.
        ReadOnlyCollection<JALREFEN.Classes.QuaneVelMenuItem> iAddinMenuList = iAddinWrapper.GetMenuList(typ, null);
        if (iAddinMenuList != null && iAddinMenuList.Count > 0)
        {
          foreach (JALREFEN.Classes.QuaneVelMenuItem iAddinMenuItem in iAddinMenuList)
          {
            clsAction iAction = new clsAction(iAddinMenuItem.Caption, Action_AddinMenu);
            // The tag pairs the owning add-in with its menu item, so the shared click handler
            // knows which add-in to call.
            iAction.Tag = new Tuple<IQuaneVelAddinKernel, JALREFEN.Classes.QuaneVelMenuItem>(iAddinWrapper.Addin, iAddinMenuItem);
            // Enabled and checked states are copied when the menu is built, and the help menu is
            // rebuilt on each click.
            iAction.EnabledFlag = iAddinMenuItem.Enabled;
            iAction.CheckedFlag = iAddinMenuItem.Checked;
            iMenuItemList.Add(iAction.GetMenuItem());
          }
         
        }
      }
      if (iMenuItemList.Count > 0)
      {
        iMenuItemList.Sort(new clsMenuItemSorter());
        foreach (MenuItem iMenuItem in iMenuItemList)
        {
          items.Add(iMenuItem);
        }
      }
    }

    public virtual void SetProgress(IQuaneVelDescriptor desc, float progress)
    { }
    
    public virtual void HideMainCnt()
    { }

    public virtual void ShowMainCnt()
    { }


    #region Command handler ================================================

    private void CommandHelp_Action(object parameter)
    {
      try
      {
        PWDebug.TraceIn();
        UIElement iUIElement = parameter as UIElement;
        if (iUIElement != null)
        {
          // A new context menu is built on every click and opened at the clicked element; a
          // parameter that is not a UIElement shows nothing.
          ContextMenu iContextMenu = new ContextMenu();
          PWUtil.Language.Classes.Language iLanguage = PWApp.App.MainLanguage;
          
          iContextMenu.Items.Add(new clsAction(iLanguage.GetString(CLNGSECTION, "btHelpContents", "Contents"), Action_Contents).GetMenuItem());
          iContextMenu.Items.Add(new clsAction(iLanguage.GetString(CLNGSECTION, "btHelpAbout", "About"), Action_About).GetMenuItem());
          this.AddAddinMenus(iContextMenu.Items, QuaneVelEnumMenuTyp.HELP);
          iContextMenu.PlacementTarget = iUIElement;
          iContextMenu.IsOpen = true;
        }
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void Action_AddinMenu(clsAction action)
    {
      try
      {
        PWDebug.TraceIn();
        // Actions without the expected tuple tag are ignored.
        Tuple<IQuaneVelAddinKernel,JALREFEN.Classes.QuaneVelMenuItem> iTuple = action.Tag as Tuple<IQuaneVelAddinKernel,JALREFEN.Classes.QuaneVelMenuItem>;
        if (iTuple != null)
        {
          clsQuaneVelFunctionHelper.ExecuteAddinMenu(PWApp.PWPO, iTuple.Item1, iTuple.Item2);
        }
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void Action_About(clsAction action)
    {
      try
      {
        PWDebug.TraceIn();
        QuaneVel.Windows.wpfAbout.FactoryShowDialog(System.Windows.Application.Current.MainWindow);
        PWDebug.TraceOut();
      }
      catch (Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void Action_Contents(clsAction action)
    {
      try
      {
        PWDebug.TraceIn();
        clsHelp.ShowHelp();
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
