/*
 * Exposes a replaceable list of docked view models to the window dock manager for binding, with an
 * empty caption and no close button.
 */
using PWUtil.WPF.Classes.ViewModel;
using System.Collections.ObjectModel;

namespace QuaneVel.Classes.ViewModel
{
  public class clsViewModelWindowDockManager : clsVMBaseUI
  {
    public const string CUIHASHKEY = "WINDOWDOCKMANAGER";

    private ObservableCollection<clsVMBaseUI> m_WindowList;

    public clsViewModelWindowDockManager()
    { }

    public override bool PrepareCloseUI()
    {
      bool iRetVal = base.PrepareCloseUI();
      if (iRetVal == true)
      {
        // Once the base allows closing, the list is released and the change is notified.
        this.WindowList = null;
      }
      return iRetVal;
    }


    public override string Caption
    {
      get { return ""; }
    }

    public override bool CloseButtonVisible
    {
      get { return false; }
    }

    public override string Hashkey
    {
      get { return CUIHASHKEY; }
    }

    public ObservableCollection<clsVMBaseUI> WindowList 
    {
      get { return m_WindowList; }
      set { m_WindowList = value; OnPropertyChanged("WindowList"); }
    }
  }
}
