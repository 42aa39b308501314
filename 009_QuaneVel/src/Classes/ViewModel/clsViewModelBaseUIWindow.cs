/*
 * Base view model for a UI hosted in a WPF window: CloseUI closes the held window, and Dispose
 * drops the reference to it.
 */
using PWUtil.WPF.Classes.ViewModel;
using System;
using System.Windows;

namespace QuaneVel.Classes.ViewModel
{
  public class clsViewModelBaseUIWindow : clsVMBaseUI
  {
    public clsViewModelBaseUIWindow()
    { }

    public clsViewModelBaseUIWindow(Window wnd)
    {
      this.Wnd = wnd;
    }

    protected override bool Dispose(bool disposing)
    {
      this.Wnd = null;
      return base.Dispose(disposing); 
    }

    public override string Caption
    {
      get { throw new NotImplementedException(); }
    }

    public override string Hashkey
    {
      get { throw new NotImplementedException(); }
    }

    public Window Wnd { get; set; }

    public override void CloseUI()
    {
      // A window must be set, through the constructor or Wnd, before CloseUI is called.
      if (Wnd == null)
        throw new NotImplementedException();
      this.Wnd.Close();
    }
  }
}
