/*
 * Presents one downloadable update through the IQuaneVelUpdateInfo and IQuaneVelDescriptor
 * interfaces and reads most values on each access from the download item and its local install
 * item. When there is no local install item, the download getters return defaults: zero progress,
 * an empty error, no error date and not downloaded. The install state is computed once and cached.
 * TriggerStateProgressChange, called by the downloader and the manager code, notifies this item's
 * subscribers first and then the update manager.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using PWUtil5;
using JALREFEN.Enumerations;
using JALREFEN.Interfaces;
using JALREFEN.EventArgs;
using JALREFEN.Exceptions;
using SOLRIREL.UpdateManager.Classes.Data.DataItem;
using SOLRIREL.UpdateManager.Classes.General;

namespace SOLRIREL.UpdateManager.Classes
{
  #region class clsUpdateInfoItem
  /// <summary>
  /// Local description object.
  /// </summary>
  internal class clsUpdateInfoItem : clsPWBase, IQuaneVelUpdateInfo, IQuaneVelDescriptor
  {
    #region private variables
    /// <summary>
    /// Guards the cached install state and the event subscriber list.
    /// </summary>
    private object m_LockObject = new object();
    private List<clsUpdateInfoItem> m_Collection = new List<clsUpdateInfoItem>();
    private clsDataItemDownloadItem m_DownloadItem;
    private clsDataItemLocalInstallItem m_LocalInstallItem = null;
    /// <summary>
    /// The constructor replaces this default with the installed version text.
    /// </summary>
    private string m_LocalVersion = "-/-";
    /// <summary>
    /// Stays null until InstallState is first read.
    /// </summary>
    private QuaneVelEnumUpdateInfoInstallState? m_InstallState = null;
    private EventHandler<QuaneVelEventBaseArgs> m_StateProgressChanged = null;
    #endregion
    #region constructors
    /// <summary>
    /// Constructor.
    /// </summary>
    /// <param name="datadesc">Download item description.</param>
    public clsUpdateInfoItem(clsDataItemDownloadItem datadesc)
    {
      m_DownloadItem = datadesc;
      m_LocalInstallItem = m_DownloadItem.LocalInstallItem;
      m_LocalVersion = clsDataItemVersion.GetLocalVersionInfo(m_DownloadItem.InstallItem.Version);
    }
    #endregion
    #region internal functions

    internal void TriggerStateProgressChange()
    {
      // This item's subscribers are notified before the manager-wide notification.
      if (m_StateProgressChanged != null)
      {
        m_StateProgressChanged(this, new QuaneVelEventBaseArgs());
      }
      this.DownloadItem.UpdateManager.TriggerStateProgressChange(this);
    }
    internal clsDataItemDownloadItem DownloadItem
    {
      get
      {
        return m_DownloadItem;
      }
    } 
    #endregion
    #region IQuaneVelUpdateInfo Members

    public ReadOnlyCollection<IQuaneVelUpdateInfo> Collection
    {
      get
      {
        // Each call builds a new snapshot, so a list already handed out does not change later.
        return new ReadOnlyCollection<IQuaneVelUpdateInfo>(m_Collection.Cast<IQuaneVelUpdateInfo>().ToArray().ToList());
      }
    }
    public float DownloadProgress
    {
      get
      {
        float progress = 0;
        if (m_LocalInstallItem != null)
        {
          progress = m_LocalInstallItem.Progress;
        }
        return progress;
      }
    }
    public string Error
    {
      get
      {
        string error = "";
        if (m_LocalInstallItem != null)
        {
          error = m_LocalInstallItem.Error;
        }
        return error;
      }
    }
    public DateTime? ErrorDate
    {
      get
      {
        DateTime? errordate = null;
        if (m_LocalInstallItem != null)
        {
          errordate = m_LocalInstallItem.ErrorDate;
        }
        return errordate;
      }
    }
    public QuaneVelEnumUpdateInfoDownloadState DownloadState
    {
      get
      {
        // Without a local install item the update counts as not downloaded.
        QuaneVelEnumUpdateInfoDownloadState state = QuaneVelEnumUpdateInfoDownloadState.ID_NOT_DOWNLOADED;
        if (m_LocalInstallItem != null)
        {
          state = m_LocalInstallItem.State;
        }
        return state;
      }
    }
    public DateTime? InstallVersionDate
    {
      get
      {
        return m_DownloadItem.InstallItem.Version.Date;
      }
    }
    public string InstallVersion
    {
      get
      {
        return m_DownloadItem.InstallItem.Version.Version;
      }
    }
    public QuaneVelEnumUpdateInfoInstallState InstallState
    {
      get
      {
        // The lock makes concurrent first reads compute the state once. Later changes are not seen
        // by this instance.
        lock (m_LockObject)
        {
          if (!m_InstallState.HasValue)
          {
            m_InstallState = clsDataItemUpdateCheck.GetInstallState(m_DownloadItem.InstallItem.GetItem<clsDataItemUpdateCheck>());
          }
        }
        return m_InstallState.Value;
      }
    }

    /// <summary>
    /// Explicit interface event, so it can be reached only through IQuaneVelUpdateInfo; add and
    /// remove share the item's lock.
    /// </summary>
    event EventHandler<QuaneVelEventBaseArgs> IQuaneVelUpdateInfo.StateProgressChanged
    {
      add
      {
        lock (m_LockObject)
        {
          m_StateProgressChanged += value;
        }
      }
      remove
      {
        lock (m_LockObject)
        {
          m_StateProgressChanged -= value;
        }
      }
    }
    #endregion
    #region IQuaneVelDescriptor Member

    public string LocalVersion
    {
      get { return m_LocalVersion; }
    }

    public string Name
    {
      get { return m_DownloadItem.Caption; }
    }

    public string TypeId
    {
      get 
      { 
        return m_DownloadItem.InstallItem.GetItem<clsDataItemComponent>().Id; 
      }
    }

    public QuaneVelEnumUpdateInfoType UpdateInfoType
    {
      get 
      { 
        return m_DownloadItem.InstallItem.GetItem<clsDataItemComponent>().Type; 
      }
    }

    public string Vendor
    {
      get { return m_DownloadItem.Vendor; }
    }

    public string VersionDescription
    {
      // Chains two lookups: the description entry of the install item, then its text entry.
      get { return m_DownloadItem.InstallItem.GetItem<clsDataItemDescription>().GetItem<clsDataItemText>().Text; }
    }

    public string VersionLink
    {
      // Reads the file entry under the same description entry that VersionDescription uses.
      get { return m_DownloadItem.InstallItem.GetItem<clsDataItemDescription>().GetItem<clsDataItemFile>().Address; }
    }
    #endregion
  }
  #endregion
}
