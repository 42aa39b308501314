/*
 * Downloads an update's install file over HTTP into the local cache, resumes from the bytes
 * already stored, and renames the file when the transfer is complete. StartResumeDownload is the
 * entry point. From the not-downloaded state, or after an error that left no local file, it sends
 * a HEAD request to record the size and create an empty .tmp file; it then calls StartDownload,
 * which aborts any earlier request and begins an asynchronous GET. WebRequest_Download appends the
 * response body, raises progress events, and finally marks the item available. PauseDownload and
 * DiscardDownload abort the request through StopDownload. m_LockObject guards m_WebRequest and the
 * local item's state across the caller's thread and the callback thread.
 */
using System;
using System.Net;
using JALREFEN.Exceptions;
using System.Threading;
using PWUtil5;
using JALREFEN.Interfaces;
using JALREFEN.Enumerations;
using System.Collections.Generic;
using SOLRIREL.UpdateManager.Classes.General;
using SOLRIREL.UpdateManager.Classes.Data.DataItem;

namespace SOLRIREL.UpdateManager.Classes
{
  #region clsDownloader
  /// <summary>
  /// Each instance serves one update info item and works on that item's local install item.
  /// </summary>
  internal class clsDownloader : clsBase
  {
    #region pravate variables
    /// <summary>
    /// Lock Object.
    /// </summary>
    private object m_LockObject = new object();
    private clsDataItemDownloadItem m_DownloadItem;
    private clsUpdateInfoItem m_InfoItem;
    private clsDataItemLocalInstallItem m_LocalInstallItem;
    /// <summary>
    /// The request in flight, or null. StartDownload replaces it, StopDownload clears it, and the
    /// callback clears it only if it is still the same request.
    /// </summary>
    private HttpWebRequest m_WebRequest;
    /// <summary>
    /// The source URL of the latest StartDownload; it is used for logging only.
    /// </summary>
    private string m_Address = "";
    /// <summary>
    /// While true, the callback waits in 20 ms steps before its first read. Each StartDownload
    /// resets it.
    /// </summary>
    private bool m_Paused = false;
    #endregion

    #region constructors
    /// <summary>
    /// Constructor.
    /// </summary>
    /// <param name="infoitem">Update info item to download.</param>
    public clsDownloader(clsUpdateInfoItem infoitem)
    {
      m_InfoItem = infoitem;
      m_DownloadItem = infoitem.DownloadItem;
      // infoitem.DownloadItem and its LocalInstallItem must already exist, because they are cached
      // here once.
      m_LocalInstallItem = m_DownloadItem.LocalInstallItem;
    }
    #endregion

    #region protected/private functions
    /// <summary>
    /// Dispose.
    /// </summary>
    /// <param name="disposing"> Flag: Is disposing.</param>
    /// <returns>Flag: Success.</returns>
    protected override bool Dispose(bool disposing)
    {
      if (disposing)
      {
        // A running download is aborted and stored as paused, so a later StartResumeDownload can
        // continue it.
        this.PauseDownload();
      }
      return base.Dispose(disposing);
    }
    private void StartDownload()
    {
      // The address comes from the install description that StartResumeDownload copied onto the
      // local item.
      m_Address = m_LocalInstallItem.GetItem<clsDataItemInstall>().File.Address;

      // Failures while creating or sending the request are not thrown; they are stored as the
      // item's Error, and StartResumeDownload saves them afterwards.
      try
      {
        // Stop eventually a current download...
        this.StopDownload();
        // StopDownload ran first, so the earlier request is aborted. The identity check at the end
        // of WebRequest_Download keeps that request's callback from clearing the new one.
        lock (m_LockObject)
        {
          // Create Web Request.
          m_Paused = false;
          // Only http and https addresses yield an HttpWebRequest; other schemes fail the cast and
          // end in the catch.
          m_WebRequest = (HttpWebRequest)HttpWebRequest.Create(new Uri(m_Address));
          m_WebRequest.Method = "GET";
          PWDebug.ShowData(0, "HTTP Request: " + m_Address + " METHOD: " + m_WebRequest.Method);
          clsHttpHelper.WriteLog("## START     : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz") + "\n## URL       : " + m_Address + " Method: GET (FILEDOWNLOAD)");

          // Download from offset position.
          if (m_LocalInstallItem.DonwloadSize > 0)
          {
            // Asks only for the bytes after those already stored. For example, with 5000 bytes
            // stored the Range header requests bytes 5000 to the end, and a server that honours it
            // answers 206.
            m_WebRequest.AddRange(m_LocalInstallItem.DonwloadSize);
          }
          // Mono may complete at once and call back on this thread, which holds the locks that pause needs: read on a pool thread then.
          m_WebRequest.BeginGetResponse(ar => { if (ar.CompletedSynchronously) ThreadPool.QueueUserWorkItem(s => WebRequest_Download(ar)); else WebRequest_Download(ar); }, m_WebRequest);
        }
      }
      catch (Exception e)
      {
        PWDebug.ShowData(0, "HTTP Response: " + m_Address + " EXCEPTION: " + e.Message);
        clsHttpHelper.WriteLog("## RESPONSE  :" + "\n## Exception: " + e.Message + "\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz"));
        m_LocalInstallItem.Error = e.Message;
      }
    }
    /// <summary>
    /// Aborts the current request, if any, and always clears the field. An aborted request usually
    /// reaches WebRequest_Download as a WebException with status RequestCanceled.
    /// </summary>
    private void StopDownload()
    {
      lock (m_LockObject)
      {
        if (m_WebRequest != null)
        {
          PWDebug.ShowData(0, "HTTP Abort: " + m_Address);

          try
          {
            clsHttpHelper.WriteLog("## ABORT REQUEST " + m_Address);
            m_WebRequest.Abort();
          }
          catch (Exception ex)
          {
            // A failed abort is logged and shown but not rethrown, so the field is still cleared.
            clsHttpHelper.WriteLog("## ABORT  :" + "\n## Exception: " + ex.Message + "\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz"));
            PWDebug.ShowData(0, "HTTP Abort: " + m_Address + " EXCEPTION: " + ex.Message);
            PWDebug.ShowError(null, ex.Message);
          }
        }
        m_WebRequest = null;
      }
    }
    #region event methods
    /// <summary>
    /// Completion callback for the GET. It writes the body to the .tmp file and then renames the
    /// file.
    /// </summary>
    private void WebRequest_Download(IAsyncResult ar)
    {
      // The request is taken from the async state rather than from m_WebRequest, which may already
      // point to a newer request.
      HttpWebRequest request = (HttpWebRequest)ar.AsyncState;
      PWDebug.ShowData(0, "HTTP Response: " + m_Address);

      try
      {
        // totalsize is the Content-Length from the HEAD request, while currentbyte counts only
        // this session's bytes, so after a resume the local percentage starts again from zero; it
        // only decides when to raise the event.
        long totalsize = m_LocalInstallItem.LocalFileSize;
        long currentbyte = 0;
        int progress = 0;
        string localfile = System.IO.Path.Combine(m_LocalInstallItem.UpdateManager.LocalCachePath, m_LocalInstallItem.LocalFile);
        // Response.
        using (HttpWebResponse response = (HttpWebResponse)request.EndGetResponse(ar))
        {
          // Buffer.
          byte[] buffer = new byte[20000];
          // OpenWrite opens or creates the file without truncating it.
          using (System.IO.FileStream lfStream = System.IO.File.OpenWrite(localfile))
          {
            // A 200 response carries the whole file, so earlier partial content is dropped. A 206
            // keeps that content and the seek appends to it.
            if (response.StatusCode != HttpStatusCode.PartialContent) lfStream.SetLength(0);
            lfStream.Seek(0, System.IO.SeekOrigin.End);
            // Read Stream.
            using (System.IO.Stream stream = response.GetResponseStream())
            {
              // While paused...
              while (m_Paused)
              {
                // m_Paused is checked only here, before the first read.
                Thread.Sleep(20);
              }
              // Read data from stream.
              int count = stream.Read(buffer, 0, buffer.Length);
              // Read returns 0 at the end of the stream, which ends the loop.
              while (count > 0)
              {
                // Write data to stream.
                lfStream.Write(buffer, 0, count);
                currentbyte += count;
                clsHttpHelper.WriteLog("## RESPONSE FILEREAD " + m_Address + " SIZE: " + count + " RECEIVED: " + currentbyte + " TOTAL: " + totalsize);

                // Calculate progress.
                if (totalsize > 0)
                {
                  // For example, 5000 of 20000 bytes gives 25. The event fires only when the whole
                  // percent changes.
                  int newprogress = (int)((float)currentbyte / totalsize * 100);
                  if (newprogress != progress)
                  {
                    progress = newprogress;
                    m_InfoItem.TriggerStateProgressChange();
                  }
                }

                // Suspend thread.
                Thread.Sleep(0);

                count = stream.Read(buffer, 0, buffer.Length);
              }
            }

            // Flush file.
            lfStream.Flush();
            lfStream.Close();
          }
        }

        // The final name is the item Id plus the extension of the source address; for example, Id
        // 42 and an address ending in .zip give 42.zip. An old file with that name is deleted
        // first, because File.Move fails when the target exists.
        lock (m_LockObject)
        {
          string newfile = System.IO.Path.Combine(m_LocalInstallItem.UpdateManager.LocalCachePath, m_LocalInstallItem.Id + System.IO.Path.GetExtension(m_LocalInstallItem.GetItem<clsDataItemInstall>().File.Address));
          if (System.IO.File.Exists(newfile))
          {
            System.IO.File.Delete(newfile);
          }
          System.IO.File.Move(localfile, newfile);
          // The size recorded from the HEAD request is kept.
          m_LocalInstallItem.SetLocalFile(System.IO.Path.GetFileName(newfile), m_LocalInstallItem.LocalFileSize);
          m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_AVAILABLE, true);
          m_LocalInstallItem.SaveChanges();
        }
        m_InfoItem.TriggerStateProgressChange();
        clsHttpHelper.WriteLog("## END       : " + m_Address + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz"));
      }
      catch (WebException we)
      {
        PWDebug.ShowData(0, "HTTP Response: " + m_Address + " EXCEPTION: " + we.Message);
        clsHttpHelper.WriteLog("## RESPONSE  FILEREAD: " + m_Address + "\n## Exception: " + we.Message + "\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz"));
        lock (m_LockObject)
        {
          // An abort by StopDownload (pause or discard) arrives as RequestCanceled and is stored
          // as paused. Any other web failure becomes an error.
          if (we.Status == WebExceptionStatus.RequestCanceled)
          {
            m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_PAUSED, true);
          }
          else
          {
            m_LocalInstallItem.Error = we.Message;
          }
          m_LocalInstallItem.SaveChanges();
        }
      }
      catch (Exception e)
      {
        PWDebug.ShowData(0, "HTTP Response: " + m_Address + " EXCEPTION: " + e.Message);
        clsHttpHelper.WriteLog("## RESPONSE  FILELOAD: " + m_Address + "\n## Exception: " + e.Message + "\n## END       : " + DateTime.Now.ToString("yyyy-dd-MM HH:mm:ss.ffffzzz"));
        lock (m_LockObject)
        {
          m_LocalInstallItem.Error = e.Message;
          m_LocalInstallItem.SaveChanges();
        }
      }

      lock (m_LockObject)
      {
        // The field is cleared only if no newer request has started in the meantime.
        if (request == m_WebRequest)
        {
          m_WebRequest = null;
        }
      }
    }
    #endregion
    #endregion

    #region internal functions
    /// <summary>
    /// Aborts the download and deletes the partial file. It then restores the caption, removes the
    /// stored install description and resets the item to not downloaded; the event is raised after
    /// the lock is released.
    /// </summary>
    public void DiscardDownload()
    {
      lock (m_LockObject)
      {
        // The path is built before SetLocalFile clears the file name below.
        string tmpfile = System.IO.Path.Combine(m_DownloadItem.UpdateManager.LocalCachePath, m_LocalInstallItem.LocalFile);
        this.StopDownload();
        if (System.IO.File.Exists(tmpfile))
        {
          System.IO.File.Delete(tmpfile);
        }
        m_LocalInstallItem.Caption = m_DownloadItem.Caption;
        m_LocalInstallItem.DeleteItem<clsDataItemInstall>(null);
        m_LocalInstallItem.SetLocalFile("", 0);
        m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_NOT_DOWNLOADED, true);
        m_LocalInstallItem.SaveChanges();
      }
      m_InfoItem.TriggerStateProgressChange();
    }
    /// <summary>
    /// Acts only while the item is downloading. In any other state nothing changes and no event is
    /// raised.
    /// </summary>
    public void PauseDownload()
    {
      bool pause = false;
      lock (m_LockObject)
      {
        if (m_LocalInstallItem.State == QuaneVelEnumUpdateInfoDownloadState.ID_DOWNLOADING)
        {
          this.StopDownload();
          m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_PAUSED, true);
          m_LocalInstallItem.SaveChanges();
          pause = true;
        }
      }
      if (pause)
      {
        m_InfoItem.TriggerStateProgressChange();
      }
    }
    /// <summary>
    /// Does nothing while the item is available or downloading. A paused item with a file, or an
    /// item with an error and a recorded file, skips the preparation and continues with
    /// StartDownload.
    /// </summary>
    public void StartResumeDownload()
    {
      lock (m_LockObject)
      { 
        if (m_LocalInstallItem.State != QuaneVelEnumUpdateInfoDownloadState.ID_AVAILABLE && m_LocalInstallItem.State != QuaneVelEnumUpdateInfoDownloadState.ID_DOWNLOADING)
        {
          bool startdownload = false;
          // "Start"?
          if (m_LocalInstallItem.State == QuaneVelEnumUpdateInfoDownloadState.ID_NOT_DOWNLOADED)
          {
            startdownload = true;
          }
          // Retry download?
          else if (m_LocalInstallItem.IsErrorPending && m_LocalInstallItem.LocalFile == "")
          {
            startdownload = true;
          }
          // Start/Retry?
          if (startdownload)
          {
            // Get InstallItem.
            clsDataItemInstall installitem = m_DownloadItem.InstallItem.GetItem<clsDataItemInstall>();
            // Initialize first download process.
            m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_DOWNLOADING, true);
            // Save file description.
            m_LocalInstallItem.SetItem(installitem);
            // The HEAD request learns the file size before any bytes are fetched.
            try
            {
              // Create head request (to determine the file of the download)...
              clsHttpRequestResult result = clsHttpHelper.Request(new Uri(installitem.File.Address), "HEAD", null, null, null, null);
              if (result.Exception == null)
              {
                string tmpfile = m_LocalInstallItem.Id + ".tmp";
                // Create file entry.
                uint filesize;
                // A missing or non-numeric Content-Length leaves filesize at 0, which switches off
                // percentage events in WebRequest_Download.
                uint.TryParse(result.HeaderCol.Get("Content-Length"), out filesize);
                m_LocalInstallItem.SetLocalFile(tmpfile, filesize);
                try
                {
                  tmpfile = System.IO.Path.Combine(m_LocalInstallItem.UpdateManager.LocalCachePath, tmpfile);
                  // File.Create makes an empty file, truncating any existing one, so the GET
                  // starts with nothing stored.
                  using (System.IO.File.Create(tmpfile)) { }
                  PWUtil5.clsFile.AllowAllAccess(tmpfile);
                }
                catch (Exception e)
                {
                  m_LocalInstallItem.Error = "Error creating local download file: " + e.Message;
                  // An empty local file name marks this item for a full retry on the next call.
                  m_LocalInstallItem.SetLocalFile("", 0);
                }
              }
              else
              {
                m_LocalInstallItem.SetLocalFile("", 0);
                m_LocalInstallItem.Error = result.Exception.Message;
              }
            }
            catch (Exception e)
            {
              m_LocalInstallItem.SetLocalFile("", 0);
              m_LocalInstallItem.Error = e.Message;
            }
          }
          // The download starts only when no error is pending. Otherwise the state falls back to
          // not downloaded if no file is recorded, or to paused if one is.
          if (!m_LocalInstallItem.IsErrorPending)
          {
            m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_DOWNLOADING, true);
            this.StartDownload();
          }
          else if (string.IsNullOrEmpty(m_LocalInstallItem.LocalFile))
          {
            m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_NOT_DOWNLOADED, false);
          }
          else
          {
            m_LocalInstallItem.SetState(QuaneVelEnumUpdateInfoDownloadState.ID_PAUSED, false);
          }
          m_LocalInstallItem.SaveChanges();
          // Unlike PauseDownload and DiscardDownload, this raises the event while still holding
          // the lock.
          m_InfoItem.TriggerStateProgressChange();
        }
      }
    }
    /// <summary>
    /// Setting this only delays the callback before its first read.
    /// </summary>
    public bool Paused
    {
      get { return m_Paused; }
      set { m_Paused = value; }
    }  
    #endregion
  }
  #endregion
}
