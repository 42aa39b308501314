/*
 * Wraps message boxes for the installer. ShowMessage puts the application's product name in an
 * empty caption, and ShowError turns an exception into a text report that it passes through
 * ShowMessage.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;

namespace PWUpdateInstaller
{
  /// <summary>
  /// Messagebox representation.
  /// </summary>
  /// <remarks>
  /// Messagebox representation.
  /// </remarks>
  internal class clsMsg
  {
    public static DialogResult ShowMessage(string text, MessageBoxButtons buttons = MessageBoxButtons.OK,
      MessageBoxIcon icon = MessageBoxIcon.Asterisk, MessageBoxDefaultButton defbutton = MessageBoxDefaultButton.Button1,
      string caption = "")
    {
      DialogResult Result = DialogResult.Abort;

      // An empty string is the default, so a caller that passes no caption gets the product name
      // as the title.
      if (caption == "")
      {
        caption = Application.ProductName;
      }

      Result = MessageBox.Show(text, caption, buttons, icon);

      return (Result);
    }

    public static DialogResult ShowError(string func, Exception exception,
      MessageBoxButtons buttons = MessageBoxButtons.OK, MessageBoxIcon icon = MessageBoxIcon.Asterisk,
      MessageBoxDefaultButton defbutton = MessageBoxDefaultButton.Button1,
      string caption = "")
    {
      DialogResult Result = DialogResult.Abort;

      // Report layout: the function name line, a blank line, then the exception message, the inner
      // exception message when there is one, and the stack trace, each on its own line.
      string Details = "Fehler: " + exception.Message;
      if (exception.InnerException != null)
      {
        Details = Details + "\nDetails: " + exception.InnerException.Message;
      }
      Details = Details + "\nCallstack: " + exception.StackTrace;
      Result = ShowMessage("Error executing function \"" + func + "\"!\n\n" + Details, buttons, icon, defbutton, caption);

      return (Result);
    }
  }
}
