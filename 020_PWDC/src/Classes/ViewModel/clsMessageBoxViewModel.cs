/*
 * Holds the text and buttons of a message box for binding: each button label is looked up in a
 * localized string table and paired with a command by index, with default and cancel flags also
 * set by index. Show and Hide only toggle Visible, and CreateCommands turns plain callbacks into
 * commands in the order the labels need.
 */
#region

using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Text;
using System.Windows.Input;
using PWUtil.Language.Classes;

#endregion

namespace PWDC.Classes.ViewModel
{
  public class clsMessageBoxViewModel : clsViewModelBase
  {
    #region Public methods

    public static ICommand[] CreateCommands(params Action[] actions)
    {
      // A null array yields an empty array; order is kept, so actions[i] becomes the command for
      // button i.
      List<ICommand> ret = new List<ICommand>();

      if (actions != null)
      {
        foreach (Action action in actions)
        {
          ret.Add(new clsCommand(action));
        }
      }

      return ret.ToArray();
    }

    private string m_DialogMessage = "";

    public clsMessageBoxViewModel(Language language, string message, enumDialogButtons buttons, int defaultbuttonindex, int cancelbuttonindex, params ICommand[] commands)
    {
      List<string> symbolNames = GetButtonStrings(language, buttons);
      List<clsCommandViewModel> lImages = new List<clsCommandViewModel>();

      this.m_DialogMessage = message;

      // commands needs at least one entry per label, since commands[i] is read for each;
      // YesNoCancel needs three. Example: YesNo with default 1 and cancel 1 flags the No button as
      // both.
      for (int i = 0; i < symbolNames.Count; i++)
      {
        lImages.Add(new clsCommandViewModel(symbolNames[i], commands[i], (defaultbuttonindex == i), (cancelbuttonindex == i)));
      }

      this.m_Commands = lImages.AsReadOnly();

    }

    /// <summary>
    /// The default is always the first button; cancel comes from GetDefaultCancelIndex.
    /// </summary>
    public clsMessageBoxViewModel(Language language, string message, enumDialogButtons buttons,
      params ICommand[] commands) : this(language,message,buttons,0,GetDefaultCancelIndex(buttons), commands)
    {
    }

    private static int GetDefaultCancelIndex(enumDialogButtons buttons)
    {
      // Cancel is the last button for the two- and three-button layouts listed; Ok and
      // CancelRetryIgnore get 0, the first button.
      switch (buttons)
      {
        case enumDialogButtons.OkCancel:
        case enumDialogButtons.YesNo:
        case enumDialogButtons.RetryCancel:
          return 1;
        case enumDialogButtons.YesNoCancel:
          return 2;
        default:
          return 0;
      }
    }

    public static List<string> GetButtonStrings(Language language, enumDialogButtons buttons)
    { 
      List<string> symbolNames = new List<string>();

      // The label order here fixes the command indexes the constructor pairs with each label.
      switch (buttons)
      {
        case enumDialogButtons.Ok:
          symbolNames.Add(
                language.GetString("MessageBox", "btOk", "OK"));
          break;
        case enumDialogButtons.OkCancel:
          symbolNames.Add(
                language.GetString("MessageBox", "btOk", "OK"));
          symbolNames.Add(
                language.GetString("MessageBox", "btCancel", "Cancel"));
          break;
        case enumDialogButtons.YesNo:
          symbolNames.Add(
                language.GetString("MessageBox", "btYes", "Yes"));
          symbolNames.Add(
                language.GetString("MessageBox", "btNo", "No"));
          break;
        case enumDialogButtons.YesNoCancel:
          symbolNames.Add(
                language.GetString("MessageBox", "btYes", "Yes"));
          symbolNames.Add(
                language.GetString("MessageBox", "btNo", "No"));
          symbolNames.Add(
                language.GetString("MessageBox", "btCancel", "Cancel"));
          break;
        case enumDialogButtons.RetryCancel:
          symbolNames.Add(
                language.GetString("MessageBox", "btRetry", "Retry"));
          symbolNames.Add(
                language.GetString("MessageBox", "btCancel", "Cancel"));
          break;
        case enumDialogButtons.CancelRetryIgnore:
          symbolNames.Add(
                language.GetString("MessageBox", "btCancel", "Cancel"));
          symbolNames.Add(
                language.GetString("MessageBox", "btRetry", "Retry"));
          symbolNames.Add(
                language.GetString("MessageBox", "btIgnore", "Ignore"));
          break;
        default:
          // Any other layout throws InvalidOperationException, so both constructors fail for it.
          throw new InvalidOperationException("There are no default string translations for this button configuration.");
      }

      return symbolNames;
    }

    public string DialogMessage
    {
      get { return m_DialogMessage; }
      private set
      {
        m_DialogMessage = value;
        this.OnPropertyChanged("DialogMessage");
      }
    }

    #region Commands

    private ReadOnlyCollection<clsCommandViewModel> m_Commands;

    public ReadOnlyCollection<clsCommandViewModel> Commands
    {
      get { return this.m_Commands; }
    }

    #endregion

    #region Visible

    private bool m_Visible;

    public bool Visible
    {
      get { return m_Visible; }
      private set
      {
        if (m_Visible != value)
        {
          m_Visible = value;
          OnPropertyChanged("Visible");
        }
      }
    }

    public void Show()
    {
      this.Visible = true;
    }

    public void Hide()
    {
      this.Visible = false;
      // The message is cleared through the field, so no DialogMessage notification is raised.
      m_DialogMessage = string.Empty;
    }

    #endregion

    #endregion
  }
}
