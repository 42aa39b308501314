/*
 * Hosts a child user control inside a full-screen main content container whose view model holds
 * the next control, the back, exit and title bar options, a close callback and an optional extra
 * button. The constructor is private, so instances come from the static factory. Closing goes
 * ahead only if the base class agrees and, for this view model type, its CloseUI also returns
 * true.
 */
using System;
using System.Windows.Controls;
using QuaneVel.Classes.ViewModel;

namespace QuaneVel.Controls;

public partial class ctrlMainCntFullscreenContainer : ctrlMainCnt
{
  /// <summary>
  /// Bundles all options into a new view model and passes it to the private constructor; the
  /// optional flags default to no back, no exit and a visible title bar.
  /// </summary>
  public static ctrlMainCntFullscreenContainer FactoryCreateControl(ctrlMainCnt nextctrl, UserControl childctrl, bool allowback = false, bool allowexit = false, bool windowtitlebar = true, Action closecallback = null, ctrlBaseUIWpfAdditionalButton additionalbuttonctrl = null)
  {
    return new ctrlMainCntFullscreenContainer(new clsVMMainCntFullscreenContainer(nextctrl, childctrl, allowback, allowexit, windowtitlebar, closecallback, additionalbuttonctrl));
  }

  private ctrlMainCntFullscreenContainer(clsVMMainCntFullscreenContainer viewmodel) : base(viewmodel)
  {
    InitializeComponent();
    AddTranslateControl((ContentControl)btExit);
    AddTranslateControl((ContentControl)btHelp);
    AddTranslateControl((ContentControl)btBack);
    // Runs after the three buttons are registered so that they pick up the application's current
    // language.
    SetLanguage(((TorneRo.App)System.Windows.Application.Current).MainLanguage);
  }

  internal override bool PrepareClose()
  {
    bool flag = base.PrepareClose();
    // CloseUI is consulted only when the base close check already succeeded, so a refused base
    // close never reaches the view model.
    if (flag && base.ViewModel is clsVMMainCntFullscreenContainer)
    {
      flag = ((clsVMMainCntFullscreenContainer)base.ViewModel).CloseUI();
    }

    return flag;
  }
}
