/*
 * Shows the catalogue entries that can be placed under the project node currently selected in the
 * kernel, and adds the chosen entry to the project. The kernel's selection event feeds
 * SetProjectNode, which stores the node, reloads the catalogue and notifies the caption.
 * GetCatalogueAllList narrows a catalogue list to visible, non-private entries that accept that
 * node. The add command passes the stored node and the selected entry to the project action. The
 * admin and refresh actions reuse base-class catalogue loading.
 */
using PWUtil.WPF.Interfaces;
using System;
using System.Collections.Generic;
using PWUtil.WPF.Classes.ViewModel;
using PWUtil.WPF.Classes.General;
using System.Windows.Input;
using PWUtil.WPF.Classes.Action;
using System.Windows;
using QuaneVel.Classes.Helper;
using PWUtil5;
using JALREFEN.Interfaces;
using JALREFEN.Enumerations;
using QuaneVel.Controls;
using JALREFEN.EventArgs;

namespace QuaneVel.Classes.ViewModel
{
  public class clsVMAddDeviceUI : clsVMDeviceCatalogBase
  {
    public const string CUIHASHKEY = "ADDDEVICE";
    private const string CLNGSECTION = "ctrlAddDeviceUI";
    private const string CDEF_CAPTION = "Add device";
    private const string CDEF_ADDDEVICETOOLTIP = "Add device";

    private PWUtil.WPF.Classes.General.clsCommand m_CommandAddDevice;
    private IQuaneVelProjectNode m_ProjectNode;
    private bool m_ProjectNodeInitialized;

    private string m_Caption = CDEF_CAPTION;
    private string m_ButtonAddDeviceTooltip = CDEF_ADDDEVICETOOLTIP;
    private List<clsAction> m_ActionList = new List<clsAction>();

    /// <summary>
    /// Subscribes to the kernel's project-node selection event, so Dispose must run with disposing
    /// true to remove the subscription; until then the kernel's event keeps a reference to this
    /// view model.
    /// </summary>
    public clsVMAddDeviceUI(ICatalogueItemUI catalogueitemui) 
      : base(catalogueitemui, null, false, CUIHASHKEY)
    {
      // Only users with the PWADMIN role get the catalogue administration action, while every user
      // gets the refresh action.
      if (PWApp.UserRoleFlag(JALREFEN.Enumerations.QuaneVelEnumUserRole.PWADMIN))
      {
        m_ActionList.Add(new clsAction("btDeviceCatalogueAdmin", "Device catalogue administration", "", Action_DeviceCatalogueAdmin));
      }
      m_ActionList.Add(new clsAction("btRefreshDeviceCatalogue", "Refresh device catalogue", "", Action_RefreshDeviceCatalogue));

      // The private list is kept next to the base ActionList so that SetLanguage can retranslate
      // exactly these actions and Dispose can clear them.
      foreach (clsAction iAction in m_ActionList)
      {
        this.ActionList.Add(iAction);
      }

      ((IQuaneVelKernel)PWApp.SOLRIREL).SetSelectedProjectNodeEvent += new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs>(SOLRIREL_SetSelectedProjectNodeEvent);

      m_CommandAddDevice = new clsCommand(CommandAddDevice_Action);
    }

    protected override bool Dispose(bool disposing)
    {
      // The handler is removed with a new delegate instance; C# delegate equality, by target and
      // method, makes it match the one added in the constructor.
      if (disposing)
      {
        ((IQuaneVelKernel)PWApp.SOLRIREL).SetSelectedProjectNodeEvent -= new EventHandler<JALREFEN.EventArgs.QuaneVelEventActionProjectNodeArgs>(SOLRIREL_SetSelectedProjectNodeEvent);
        m_ActionList.Clear();
      }
      return base.Dispose(disposing);
    }

    #region public properties ==============================================

    public override string Caption { get { return m_Caption; } }
    public string ButtonAddDeviceTooltip { get { return m_ButtonAddDeviceTooltip; } }
    public override bool CloseButtonVisible { get { return false; } }
    public ICommand CommandAddDevice { get { return m_CommandAddDevice; } }
    public override string Hashkey { get { return CUIHASHKEY; } }

    public override bool IsMasterProjectNodeUI { get { return false; } }
    #endregion

    #region public methods =================================================

    public override void SetLanguage(PWUtil.Language.Classes.Language language)
    {
      base.SetLanguage(language);
      // The third argument is the default text passed to the lookup, and the caption is looked up
      // under a key equal to the section name.
      m_Caption = language.GetString(CLNGSECTION, CLNGSECTION, CDEF_CAPTION);
      m_ButtonAddDeviceTooltip = language.GetString(CLNGSECTION, "btAddDevice", CDEF_ADDDEVICETOOLTIP);

      OnPropertyChanged("ButtonAddDeviceTooltip");
      OnPropertyChanged("Caption");

      foreach (clsAction iAction in m_ActionList)
      {
        iAction.SetLanguage(language, CLNGSECTION);
      }
    }

    public void SetProjectNode(JALREFEN.Interfaces.IQuaneVelProjectNode node)
    {
      // The initialized flag is needed because the first node can be null, which equals the
      // field's initial null; without it, a first call with null would skip the reload. Later
      // calls with the same node do nothing.
      if ((m_ProjectNodeInitialized == false) || (m_ProjectNode != node))
      {
        m_ProjectNodeInitialized = true;
        m_ProjectNode = node;
        ReloadCatalogue();
        OnPropertyChanged("Caption");
      }
    }
    #endregion

    #region protected methods ==============================================

    /// <summary>
    /// Keeps only visible, non-private entries that accept the current node as parent; the node is
    /// passed as IQuaneVelProjectNode2, which is null when it does not implement that interface.
    /// </summary>
    protected override List<clsVMCatalogueNodeItem> GetCatalogueAllList(List<clsVMCatalogueNodeItem> list)
    {
      List<clsVMCatalogueNodeItem> iOutList = new List<clsVMCatalogueNodeItem>();
      foreach (clsVMCatalogueNodeItem iItem in list)
      {
        // The direct cast requires every catalogue node here to implement IQuaneVelCatalogueNode3,
        // otherwise an InvalidCastException leaves this method.
        if ((iItem.CatalogueNode.Visible == true) &&
            (((IQuaneVelCatalogueNode3)(iItem.CatalogueNode)).IsValidParentNode(m_ProjectNode as IQuaneVelProjectNode2)) &&
            (iItem.CatalogueNode.PrivateNode == false))
        {
          iOutList.Add(iItem);
        }
      }
      return iOutList;
    }
    #endregion

    #region Event Handler ==================================================

    /// <summary>
    /// Ignores the event arguments and reads the selection from the kernel, so the panel follows
    /// the kernel's current node.
    /// </summary>
    private void SOLRIREL_SetSelectedProjectNodeEvent(object sender, QuaneVelEventActionProjectNodeArgs e)
    {
      SetProjectNode(PWApp.SOLRIREL.SelectedProjectNode);
    }
    #endregion

    #region Action Handlers ================================================

    private void Action_RefreshDeviceCatalogue(clsAction action)
    {
      try
      {
        PWDebug.TraceIn();
        // Delegates to the base-class refresh command, passing no parameter.
        CommandRefreshDeviceCatalogue.Execute(null);
        PWDebug.TraceOut();
      }
      catch(Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }

    private void Action_DeviceCatalogueAdmin(clsAction action)
    {
      try
      {
        PWDebug.TraceIn();
        // The callback reloads this panel's catalogue through InitializeData(true). It is handed
        // to the full-screen admin UI, which decides when to run it.
        Action iAction = () =>
        {
          this.InitializeData(true);
        };
        PWApp.App.ShowFullscreenUi(typeof(ctrlUIDeviceCatalogueAdmin), iAction);
        PWDebug.TraceOut();
      }
      catch(Exception ex)
      {
        PWDebug.ShowException(ex);
      }
    }
    #endregion

    #region Command handler ================================================

    private void CommandAddDevice_Action(object parameter)
    {
      try
      {
        PWDebug.TraceIn();
        // When the command comes from an item template, the clicked element's DataContext becomes
        // the selection; any other parameter leaves the current SelectedItem in place.
        FrameworkElement iElement = parameter as FrameworkElement;
        if (iElement != null)
        {
          clsVMCatalogueNodeItem iItem = iElement.DataContext as clsVMCatalogueNodeItem;
          if (iItem != null)
          {
            this.SelectedItem = iItem;
          }
        }

        if(this.SelectedItem != null)
        {
          // Selecting the target node in the kernel first makes the kernel selection match the
          // parent the entry is added under.
          if(m_ProjectNode != null)
            clsQuaneVelHelpers.SetSelectedProjectNode(m_ProjectNode);

          // A null m_ProjectNode is passed through, which adds the entry without a parent node;
          // the returned string is used below as the new node's guid.
          string iGuid = PWApp.PWPO.Action.ProjectAddCatalogueNode(clsGuid.GetGuid(false), m_ProjectNode, this.SelectedItem.CatalogueNode);
            
          // Only after a parentless add is the new node looked up and selected, because with a
          // parent the selection was already set above. An empty guid means there is nothing to
          // select.
          if(!string.IsNullOrEmpty(iGuid) && (m_ProjectNode == null))
          {
            IQuaneVelProjectNode n = PWApp.SOLRIREL.Project.GetProjectNode(iGuid);
            if (n != null)
              PWApp.SOLRIREL.BeginSetSelectedProjectNode(clsGuid.GetGuid(false), n, null, null);
          }  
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
