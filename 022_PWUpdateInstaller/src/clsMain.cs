/*
 * Reads the update description path from the UPDATEDESCRIPTION switch, loads that file and keeps
 * its local install item for the form, which reads it through Program.MainClass. If the
 * constructor fails, it shows a message and leaves Initialized false. ShowApplicationWindow blocks
 * in the form's message loop until the form closes.
 */
using SOLRIREL.UpdateManager;
using SOLRIREL.UpdateManager.Classes.Data.DataFile;
using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using PWUpdateInstaller.Classes;
using System.IO;
using System.Windows.Forms;

namespace PWUpdateInstaller
{
  internal class clsConsts
  {
    /// <summary>
    /// Singleinstance Mutex-ID
    /// </summary>
    public const string CSINGLEINSTANCEMUTEXID = "79A972E0-3905-46ED-AED8-168546FC83C2";
  }

  internal class clsMain
	{
    private bool m_Initialized = false;
    private clsDataItemLocalInstallItem m_LocalInstallItem;
    private frmMain m_FormMain;
    private string m_InstallItemFilename = "";

    public clsMain()
    {
      PWUpdateInstaller.Classes.clsCmdLine CmdLine = new PWUpdateInstaller.Classes.clsCmdLine();

      // The lookup ignores case, so -updatedescription and /UpdateDescription=x both match, and a
      // repeated switch keeps its last value.
      clsCmdLineEntry Entry = CmdLine.GetCmdLineEntry("UPDATEDESCRIPTION");
      if (Entry == null)
      {
        clsMsg.ShowMessage("Commandline entry UPDATEDESCRIPTION missing.");
        return;
      }

      if (!System.IO.File.Exists(Entry.Value))
      {
        clsMsg.ShowMessage("File <" + Entry.Value + "> not found.");
        return;
      }
      // Stored only after the existence check, so the form always gets a path that existed at
      // startup.
      m_InstallItemFilename = Entry.Value;

      clsDataFileLocalInstallItem DataFile = new clsDataFileLocalInstallItem(null);
      DataFile.LoadData(m_InstallItemFilename);

      m_LocalInstallItem = DataFile.GetItem<clsDataItemLocalInstallItem>();

      //Erfolgreich initialisiert
      m_Initialized = true;
    }

    public bool Initialized {get {return (m_Initialized);}}
    public clsDataItemLocalInstallItem LocalInstallItem { get { return (m_LocalInstallItem); } }
    /// <summary>
    /// The form looks up the packed install file in this file's folder.
    /// </summary>
    public string InstallItemFilename { get { return (m_InstallItemFilename); } }

    public void ShowApplicationWindow()
    {
      m_FormMain = new frmMain();
      // Blocks until the form closes; Shutdown runs after this returns.
      Application.Run(m_FormMain);
    }

    public void Shutdown()
    {
      m_FormMain = null;
    }
  }
}
