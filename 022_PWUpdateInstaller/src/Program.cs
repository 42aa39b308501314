/*
 * Starts the installer as a single instance. A named mutex stops a second copy, then the main
 * object is built, its window runs if setup succeeded, and Shutdown is called whenever that object
 * exists. Each stage reports its exception in a message box, and Main returns 0 on every path.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using PWUpdateInstaller;

namespace PWUpdateInstaller
{
	static class Program
	{
    public static clsMain MainClass { get; set; }

    /// <summary>
    /// Same text layout as clsMsg.ShowError, but it calls the message box directly, so an empty
    /// caption stays empty instead of becoming the product name.
    /// </summary>
    private static DialogResult ShowError(string func, Exception exception,
    MessageBoxButtons buttons = MessageBoxButtons.OK, MessageBoxIcon icon = MessageBoxIcon.Asterisk,
    MessageBoxDefaultButton defbutton = MessageBoxDefaultButton.Button1,
      string caption = "")
    {
      DialogResult Result = DialogResult.Abort;

      string Details = "Fehler: " + exception.Message;
      if (exception.InnerException != null)
      {
        Details = Details + "\nDetails: " + exception.InnerException.Message;
      }
      Details = Details + "\nCallstack: " + exception.StackTrace;
      Result = MessageBox.Show("Error executing function \"" + func + "\"!\n\n" + Details, caption, buttons, icon, defbutton);

      return (Result);
    }

    [STAThread]
		static int Main()
		{
			int Result = 0;
      try
      {
        bool SingleInstance = true;
        Mutex Mut = null;
        if (SingleInstance)
        {
          // Asks for initial ownership. The out flag turns false when another process already
          // holds this name, and that process then gets only the notice and does no work.
          Mut = new Mutex(true, clsConsts.CSINGLEINSTANCEMUTEXID, out SingleInstance);
          if (!SingleInstance)
          {
            MessageBox.Show("Application already running.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
          }
        }

        if (SingleInstance)
        {
          Application.EnableVisualStyles();
          Application.SetCompatibleTextRenderingDefault(false);

          try
          {
            //Prepare main-classe - is a program file classe
            MainClass = new clsMain();
          }
          catch (Exception E)
          {
            ShowError("Program initialise step 1", E);
          }

          // If the constructor returned early, Initialized is false and no window opens; if it
          // threw, MainClass is null.
          if ((MainClass != null) && (MainClass.Initialized))
          {
            try
            {
              MainClass.ShowApplicationWindow();
            }
            catch (Exception E)
            {
              ShowError("Program initialise step 2", E);
            }
          }

          if (MainClass != null)
          {
            MainClass.Shutdown();
          }
        }
        // Keeps the mutex reachable up to here, so the collector cannot finalize it and free the
        // name while the window runs.
        GC.KeepAlive(Mut);
      }
      catch (Exception E)
      {
        ShowError("Program initialise step 3", E);
      }

			return Result;
		}
	}
}
