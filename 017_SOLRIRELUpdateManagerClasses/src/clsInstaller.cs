/*
 * Hands a downloaded update to a separate installer program in the application's folder. Start
 * checks that both the installer and the cached update file exist, then launches the installer
 * with the path of the item's .pwupd description. Any failure is stored as the item's error,
 * saved, and reported through the update manager's state event.
 */
using System;
using System.IO;
using System.Windows.Forms;
using PWUtil5;
using JALREFEN.Exceptions;
using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using SOLRIREL.UpdateManager.Classes.General;

namespace SOLRIREL.UpdateManager.Classes
{
  #region class clsInstaller
  internal class clsInstaller : clsBase
  {
    #region private variables
    private clsDataItemDownloadItem m_DownloadItem;
    private clsUpdateInfoItem m_InfoItem;
    private clsDataItemLocalInstallItem m_LocalInstallItem;
    #endregion
    #region constructors
    /// <summary>
    /// Constructor.
    /// </summary>
    /// <param name="infoitem">Update info item to install.</param>
    public clsInstaller(clsUpdateInfoItem infoitem)
    {
      m_InfoItem = infoitem;
      m_DownloadItem = infoitem.DownloadItem;
      m_LocalInstallItem = m_DownloadItem.LocalInstallItem;
    }
    #endregion
    #region public functions
    /// <summary>
    /// Start update installation.
    /// </summary>
    public void Start()
    {
      try
      {
        string updatefile = System.IO.Path.Combine(m_DownloadItem.UpdateManager.LocalCachePath, m_LocalInstallItem.LocalFile);
        // The installer must sit in the same folder as the running executable.
        string installer = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Application.ExecutablePath), "PWUpdateInstaller.exe");

        if (!System.IO.File.Exists(installer))
        {
          throw new QuaneVelException("File <" + installer + "> not found.");
        }
        if (!System.IO.File.Exists(updatefile))
        {
          throw new QuaneVelException("File <" + updatefile + "> not found.");
        }
        // The quoted .pwupd description path is passed to the installer, not the downloaded file
        // itself.
        clsProcessTools.Execute(installer, "/UPDATEDESCRIPTION \"" + System.IO.Path.Combine(m_DownloadItem.UpdateManager.LocalCachePath, m_LocalInstallItem.Id + ".pwupd") + "\"", null, false, false, false);
      }
      catch (Exception e)
      {
        m_LocalInstallItem.Error = e.Message;
        m_LocalInstallItem.SaveChanges();
        m_DownloadItem.UpdateManager.TriggerStateProgressChange(m_InfoItem);
      }
    }
    #endregion
  }
  #endregion
}
