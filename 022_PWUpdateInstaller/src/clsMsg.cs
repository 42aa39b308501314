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

      string E = "Fehler: " + exception.Message;
      if (exception.InnerException != null)
      {
        E = E + "\nDetails: " + exception.InnerException.Message;
      }
      E = E + "\nCallstack: " + exception.StackTrace;
      Result = ShowMessage("Error executing function \"" + func + "\"!\n\n" + E, buttons, icon, defbutton, caption);

      return (Result);
    }
  }
}
