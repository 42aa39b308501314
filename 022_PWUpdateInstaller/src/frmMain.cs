/*
 * Shows install progress and runs the install once the form is visible; a one-shot timer runs
 * every step on the UI thread. The steps check that the packed file exists, wait if needed until
 * no window of the host application remains, extract the zip into a fresh temp folder, start the
 * stub from there, then delete the folder. A failure sets a flag that skips the later steps, and
 * the form closes itself at the end. The cancel flag is read only during and just after
 * extraction.
 */
namespace PWUpdateInstaller
{
  using System;
  using System.Windows.Forms;
  using System.IO;
  using System.Text;

  using Ionic.Zip;
  using SOLRIREL.UpdateManager;
  using SOLRIREL.UpdateManager.Classes.Data.DataItem;
  using SOLRIREL.UpdateManager.Classes.Data.DataFile;
  using SOLRIREL.UpdateManager.Classes.General;
  using PWUtil5;
  using PWUpdateInstaller.Classes;

  public partial class frmMain : Form
  {
    private clsDataItemLocalInstallItem m_LocalInstallItem;
    /// <summary>
    /// Set by the cancel button; read by the extraction progress handler and checked once after
    /// extraction.
    /// </summary>
    private bool m_Cancel;
    private string m_CachePath = "";

    public frmMain()
    {
      InitializeComponent();

      // Needs Program.MainClass assigned and initialised before the form is built.
      m_LocalInstallItem = Program.MainClass.LocalInstallItem;

      this.lblHeadline.Text = "Install <" + m_LocalInstallItem.Caption + ">";
      // Path.Combine with a single argument returns it unchanged, so this is just the folder of
      // the description file.
      this.m_CachePath = Path.Combine(Path.GetDirectoryName(Program.MainClass.InstallItemFilename));

      this.timStartup.Tick += timStartup_Tick;
    }

    protected override void OnLoad(EventArgs e)
    {
      //This is the earliest point we can invoke the startupprocess
      base.OnLoad(e);
      // A 1 ms timer started here puts off the install until the message loop has shown the form.
      timStartup.Enabled = true;
    }

    private void SetProgress(int percent)
    {
      // Expects 0 to 100, the bar's default range. Update repaints at once, because the UI thread
      // stays busy until the install ends.
      this.prgBarState.Value = percent;
      this.prgBarState.Update();
      this.lblFilePercent.Text = percent.ToString() + "%";
      this.lblFilePercent.Update();
    }

    /// <summary>
    /// Disabling the timer first makes this tick run only once.
    /// </summary>
    private void timStartup_Tick(object sender, EventArgs e)
    {
      //Stop timer
      timStartup.Enabled = false;

      //Construct filename
      string InstallFile = Path.Combine(m_CachePath, m_LocalInstallItem.LocalFile);

      try
      {
        //Check failure mask
        bool ErrorOccured = false;

        //Retrieve Installitem
        clsDataItemInstall InstallItem = m_LocalInstallItem.GetItem<clsDataItemInstall>();

        string TempPath = "";

        if (!File.Exists(InstallFile))
        {
          clsMsg.ShowMessage("File <" + InstallFile + "> not found.");
          ErrorOccured = true;
        }

        if (!ErrorOccured)
        {
          // When the install item asks for it, loops until no matching window is found. OK checks
          // again; Cancel, the default button, stops the install.
          if (InstallItem.RequiresQuaneVelClose == enumYesNo.Yes)
          {
            //Check for a running instance of QuaneVel
            while (true)
            {
              // Each '#' is wrapped as '[#]' before the pattern goes to the window finder.
              clsFindWindow WindowFinder = new clsFindWindow("*######QUANEVEL######".Replace("#", "[#]"), false);
              int Wnd = 0;
              try { Wnd = WindowFinder.FindWindowLike(); }
              catch (TypeLoadException) { } //Mono has no user32 EnumWindows: no QuaneVel window to find
              if (Wnd != 0)
              {
                //QuaneVel still running
                if (MessageBox.Show("The installation will update components of QuaneVel. " +
                                    "Please close all instances of QuaneVel before you continue.", 
                                    "QuaneVel",
                                    MessageBoxButtons.OKCancel, 
                                    MessageBoxIcon.Question, 
                                    MessageBoxDefaultButton.Button2) == DialogResult.Cancel)
                {
                  ErrorOccured = true;
                  break;
                }
              }
              else
              {
                //No QuaneVel running
                break;
              }
            }
          }
        }

        if (!ErrorOccured)
        {
          //Construct temp path
          lblAction.Text = "Unpack Installfile";
          lblAction.Update();

          try
          {
            //Build unique temp-
            int i = 0;
            TempPath = Path.Combine(Path.GetTempPath(), "PWINSTALL");
            // Takes the first free name: PWINSTALL, then PWINSTALL1, PWINSTALL2 and so on.
            while (Directory.Exists(TempPath))
            {
              i++;
              TempPath = Path.Combine(Path.GetTempPath(), "PWINSTALL" + i.ToString());
            }
            Directory.CreateDirectory(TempPath);

            //Unpack Zip
            using (ZipFile Zip = ZipFile.Read(InstallFile))
            {
              //definitions
              Zip.AlternateEncoding = Encoding.GetEncoding("UTF-8");
              Zip.AlternateEncodingUsage = ZipOption.AsNecessary;
              Zip.ZipErrorAction = ZipErrorAction.InvokeErrorEvent;
              Zip.ParallelDeflateThreshold = -1;
              // All entries land directly in the temp folder, so files with the same name from
              // different folders overwrite each other without notice.
              Zip.FlattenFoldersOnExtract = true;
              // Fills the first half of the progress bar and lets cancel stop the extraction.
              Zip.ExtractProgress += this.Zip_ExtractProgress;

              //Extract
              Zip.ExtractAll(TempPath, ExtractExistingFileAction.OverwriteSilently);
            }
            
            //Check cancelation
            ErrorOccured = m_Cancel;
          }
          catch (Exception E)
          {
            clsMsg.ShowError("Unpack Installfile", E);
            ErrorOccured = true;
          }
       }

        if (!ErrorOccured)
        {
          // From here on cancel is disabled and the stub runs to the end.
          btCancel.Enabled = false;
          // $(PATH) becomes the temp folder: with TempPath C:\Temp\PWINSTALL1, a stub of
          // $(PATH)\setup.exe turns into C:\Temp\PWINSTALL1\setup.exe.
          string StubFile = InstallItem.Stub.Replace(@"$(PATH)", TempPath);
          string Args = InstallItem.CmdLine.Replace(@"$(PATH)", TempPath);

          // Extraction filled 0 to 50; the stub start, the cleanup and the finish show 75, 90 and
          // 100.
          SetProgress(75);

          lblAction.Text = "Installation active. Please wait!";
          lblAction.Update();

          try
          {
            // Asks for admin rights only when the install item says so. A cancelled start is
            // swallowed and cleanup still runs.
            clsProcessTools.Execute(StubFile, Args, null, false, 
              (InstallItem.RequiresAdminRights == enumYesNo.Yes), true);
          }
          catch (OperationCanceledException)
          {
          }

          SetProgress(90);

          lblAction.Text = "Remove temporary files";
          lblAction.Update();
          try
          {
            // Cleanup errors are ignored, so they cannot turn a finished install into an error
            // report.
            Directory.Delete(TempPath, true);
          }
          catch
          {}

          SetProgress(100);

          lblAction.Text = "Installation completed";
          lblAction.Update();
        }
      }
      catch (Exception E)
      {
        // Any exception a step did not catch is reported with the install file path, then the form
        // closes.
        clsMsg.ShowError("Install " + InstallFile, E);
      }

      //Close proposal window
      Close();
    }

    /// <summary>
    /// Runs on the UI thread inside ExtractAll. DoEvents handles pending messages so that a cancel
    /// click can set m_Cancel during extraction.
    /// </summary>
    private void Zip_ExtractProgress(object sender, ExtractProgressEventArgs e)
    {
      //Progress for the possibility to stop
      Application.DoEvents();

      //Handle cancel request
      e.Cancel = m_Cancel;

      //Recalc Zip progress
      if (e.EntriesTotal != 0)
      {
        // Maps extraction to 0 to 50 percent: 30 of 120 entries gives 30 / 120 * 50 = 12.5, cut to
        // 12.
        int Percentage = (int)((float)e.EntriesExtracted / e.EntriesTotal * 50);
        this.SetProgress(Percentage);
      }
    }

    private void btCancel_Click(object sender, EventArgs e)
    {
      m_Cancel = true;
    }
  }
}
