/*
 * Holds the clsLogListItem shown by the error-details view. The item is fixed at construction and
 * exposed read-only through ErrorItem.
 */
using PWUtil.WPF.Classes.ViewModel;
using System;

namespace QuaneVel.Classes.ViewModel
{
  public class clsViewModelErrorDetails : clsVMBaseUI 
  {
    public clsViewModelErrorDetails(clsLogListItem erroritem)
    {
      this.ErrorItem = erroritem;
    }

    protected override bool Dispose(bool disposing)
    {
      return base.Dispose(disposing);
    }

    public clsLogListItem ErrorItem { get; private set; }

    public override string Caption
    {
      get { throw new NotImplementedException(); }
    }

    public override string Hashkey
    {
      get { throw new NotImplementedException(); }
    }
  }
}
