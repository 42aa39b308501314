/*
 * Acts as a minimal FDT frame for a DTM. It takes the DTM's callbacks and answers them with fixed
 * or simple results. Save, lock and audit-trail requests are granted without doing any work. The
 * schema path comes from settings, and bulk-data folders are created under a temporary directory.
 * Topology queries return empty lists. Error messages go to the DtmError event, while progress and
 * prepared-to-release calls go to virtual hooks that InfoReaderDtmContainer overrides. Every other
 * request fails with a COM E_FAIL error.
 */
using System;
using System.Globalization;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using Fdt.InteractionManager.DtmInteractionInterface;
using Ralronex.COMInterop;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.BaseTypeExtensions;
using MelmeNix.Runtime.Fdt1Runtime.PlatformDependent;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.ActiveXComWrapper;
using MelmeNix.Runtime.Utilities.FolderHelper;
using MelmeNix.Runtime.Utilities.TransactionHelper;

namespace MelmeNix.Runtime.Fdt1Runtime.Registration
{
  internal class InfoReaderFrame
    : BaseAspects,
      IFdtContainer,
      IDtmEvents,
      IDtmEvents2,
      IFdtActiveX,
      IFdtActiveX2,
      IFdtDialog,
      IFdtBulkData,
      IDtmAuditTrailEvents,
      IFdtTopology,
      IFdtBtmTopology,
      IDtmRedundancyEvents,
      IDtmScanEvents,
      IDtmSingleInstanceDataAccessEvents,
      IDtmSingleDeviceDataAccessEvents
  {
    /// <summary>
    /// Root folder for bulk data, created lazily by InitBulkDataPath and then kept for the life of
    /// this instance, so every bulk-data path it returns shares one temporary folder.
    /// </summary>
    private string _bulkDataPath;

    /// <summary>
    /// Initializes a new instance of the <see cref="InfoReaderFrame"/> class.
    /// </summary>
    /// <param name="baseAspects">The base aspects.</param>
    public InfoReaderFrame(BaseAspects baseAspects)
      : base(baseAspects)
    {
    }

    /// <summary>
    /// Raised from IDtmEvents.OnErrorMessage with this frame as sender, the DTM's system tag as the
    /// second argument and the error text as the third.
    /// </summary>
    public event Action<object, string, string> DtmError;

    #region FDT Interface IFdtContainer

    bool IFdtContainer.SaveRequest(string systemTag)
    {
      // Grants every save request without storing anything.
      return true;
    }

    bool IFdtContainer.LockDataSet(string systemTag)
    {
      return true;
    }

    bool IFdtContainer.UnlockDataSet(string systemTag)
    {
      return true;
    }

    string IFdtContainer.GetXmlSchemaPath()
    {
      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase049);

      // An empty or missing setting gives an empty path rather than an exception.
      string xmlSchemaPath = Settings.FdtXmlSchemaPath;
      if (string.IsNullOrEmpty(xmlSchemaPath))
      {
        return string.Empty;
      }

      try
      {
        // Sets the path, where the DTMSystemTagListXMLSchema.xml file is,.
        
        if (!xmlSchemaPath.EndsWith(Path.DirectorySeparatorChar.ToString(CultureInfo.InvariantCulture), StringComparison.OrdinalIgnoreCase))
        {
          // Guarantees a trailing separator, so "C:\schemas" becomes "C:\schemas\" where backslash
          // is the separator, while "C:\schemas\" is left as it is.
          xmlSchemaPath += Path.DirectorySeparatorChar;
        }
        return xmlSchemaPath;
      }
      catch (Exception ex)
      {
        // Any failure while normalising the path is logged, and the method then falls through to
        // return an empty string instead of passing the exception back to the DTM.
        LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMContainerBase050 + DTMContainerResources.BlankString + ex.Message, ex);
      }
      return string.Empty;
    }

    void IDtmEvents.OnParameterChanged(string systemTag, string parameter)
    {
    }

    void IDtmEvents.OnErrorMessage(string systemTag, string errorMessage)
    {
      // The system tag is passed into the dtmId parameter of OnDtmError.
      OnDtmError(this, systemTag, errorMessage);
    }

    void IDtmEvents.OnProgress(string systemTag, string title, short percent, bool show)
    {
      // Routed to the virtual hook, which InfoReaderDtmContainer uses to extend its
      // prepared-to-release wait while the DTM keeps reporting progress.
      OnProgress(systemTag, title, percent, show);
    }

    void IDtmEvents.OnUploadFinished(string invokeId, bool success)
    {
    }

    void IDtmEvents.OnDownloadFinished(string invokeId, bool success)
    {
    }

    void IDtmEvents.OnApplicationClosed(string invokeId)
    {
    }

    void IDtmEvents.OnFunctionChanged(string systemTag)
    {
    }

    void IDtmEvents.OnChannelFunctionChanged(string systemTag, string channelPath)
    {
    }

    void IDtmEvents.OnPrint(string systemTag, string functionCall)
    {
    }

    void IDtmEvents.OnNavigation(string systemTag)
    {
    }

    void IDtmEvents.OnOnlineStateChanged(string systemTag, bool onlineState)
    {
    }

    void IDtmEvents.OnPreparedToRelease(string systemTag)
    {
      // Forwarded to the virtual hook, which InfoReaderDtmContainer deliberately leaves empty so
      // that nothing is signalled on the DTM's calling thread.
      OnPreparedToRelease();
    }

    void IDtmEvents.OnPreparedToReleaseCommunication(string systemTag)
    {
    }

    void IDtmEvents.OnInvokedFunctionFinished(string invokeId, bool success)
    {
    }

    void IDtmEvents.OnScanResponse(string invokeId, string response)
    {
    }

    void IDtmScanEvents.OnScanHardwareResponse(string invokeId, string response)
    {
    }
    #endregion

    #region FDT Interface IFdtContainerEvents2
    void IDtmEvents2.OnStateChanged(string systemTag, string xmldoc)
    {
    }
    #endregion

    #region FDT Interface IFdtActiveX
    bool IFdtActiveX.OpenActiveXControlRequest(string systemTag, string functionCall)
    {
      // Each UI and topology-changing request in this frame is refused with a COM E_FAIL error,
      // which the DTM sees as a failed call.
      throw ThrowEFail();
    }

    bool IFdtActiveX.CloseActiveXControlRequest(string invokeId)
    {
      throw ThrowEFail();
    }
    #endregion

    #region FDT Interface IFdtActiveX2
    bool IFdtActiveX2.OpenDialogActiveXControlRequest(string systemTag, string functionCall)
    {
      throw ThrowEFail();
    }

    bool IFdtActiveX2.OpenChannelActiveXControlRequest(string channelPath, string functionCall)
    {
      throw ThrowEFail();
    }

    bool IFdtActiveX2.CloseChannelActiveXControlRequest(string invokeId)
    {
      throw ThrowEFail();
    }

    bool IFdtActiveX2.OpenDialogChannelActiveXControlRequest(string channelPath, string functionCall)
    {
      throw ThrowEFail();
    }
    #endregion

    #region FDT Interface IFdtDialog
    string IFdtDialog.UserDialog(string systemTag, string userMessage)
    {
      throw ThrowEFail();
    }
    #endregion

    #region FDT Interface IFdtBulkData
    string IFdtBulkData.GetProjectRelatedPath(string systemTag)
    {
      // Project-related data goes into a "p" subfolder, for example <temp>\<guid>\p\TAG1 for
      // system tag "TAG1". CreateDirectory does nothing if the folder already exists, and a null
      // system tag makes Path.Combine throw.
      InitBulkDataPath();
      string path1 = Path.Combine(_bulkDataPath, "p");
      string path2 = Path.Combine(path1, systemTag);
      Directory.CreateDirectory(path2);
      return path2;
    }

    string IFdtBulkData.GetInstanceRelatedPath(string systemTag)
    {
      // Instance-related data sits directly under the per-frame folder, for example
      // <temp>\<guid>\TAG1, beside the "p" folder used for project data.
      InitBulkDataPath();
      string path = Path.Combine(_bulkDataPath, systemTag);
      Directory.CreateDirectory(path);
      return path;
    }
    #endregion

    #region FDT Interface IDtmAuditTrailEvents

    bool IDtmAuditTrailEvents.OnStartTransaction(string systemTag)
    {
      // Transactions are always accepted, and audit entries between them are dropped.
      return true;
    }

    void IDtmAuditTrailEvents.OnAuditTrailEvent(string systemTag, string logEntry)
    {
    }

    bool IDtmAuditTrailEvents.OnEndTransaction(string systemTag)
    {
      return true;
    }

    #endregion

    #region FDT Interface IFdtBtmTopology
    string IFdtTopology.GetParentNodes(string systemTag)
    {
      // The result is an FDT document with only a default namespace and an empty list: <?xml
      // version="1.0"?><FDT
      // xmlns="x-schema:DTMSystemTagListSchema.xml"><DtmParentList></DtmParentList></FDT>.
      StringBuilder dtmXML = CreatePreparedStringBuilder(new string[1] { "x-schema:DTMSystemTagListSchema.xml" }, new string[1] { string.Empty });
      dtmXML.Append("<DtmParentList>");
      dtmXML.Append("</DtmParentList></FDT>");
      return dtmXML.ToString();
    }

    string IFdtBtmTopology.GetChildNodes(string systemTag, string channelPath)
    {
      StringBuilder dtmXML = CreatePreparedStringBuilder(new string[1] { "x-schema:DTMSystemTagListSchema.xml" }, new string[1] { string.Empty });
      dtmXML.Append("<DtmChildList>");
      dtmXML.Append("</DtmChildList></FDT>");
      return dtmXML.ToString();
    }

    string IFdtBtmTopology.CreateChild(string deviceType, string channelPath)
    {
      throw ThrowEFail();
    }

    bool IFdtBtmTopology.DeleteChild(string systemTag, string channelPath)
    {
      throw ThrowEFail();
    }

    IBtm IFdtBtmTopology.GetBtmForSystemTag(string systemTag)
    {
      throw ThrowEFail();
    }

    string IFdtBtmTopology.GetBtmInfoList()
    {
      throw ThrowEFail();
    }

    bool IFdtBtmTopology.MoveChild(string systemTag, string destinationchannelPath)
    {
      throw ThrowEFail();
    }

    bool IFdtBtmTopology.ReleaseBtmForSystemTag(string systemTag)
    {
      throw ThrowEFail();
    }

    #endregion

    #region FDT Interface IFdtTopology
    string IFdtBtmTopology.GetParentNodes(string systemTag)
    {
      // Produces the same empty parent list as the IFdtTopology version, so DTMs and block DTMs
      // see no parents.
      StringBuilder dtmXML = CreatePreparedStringBuilder(new string[1] { "x-schema:DTMSystemTagListSchema.xml" }, new string[1] { string.Empty });
      dtmXML.Append("<DtmParentList>");
      dtmXML.Append("</DtmParentList></FDT>");
      return dtmXML.ToString();
    }

    string IFdtTopology.GetChildNodes(string systemTag, string channelPath)
    {
      StringBuilder dtmXML = CreatePreparedStringBuilder(new string[1] { "x-schema:DTMSystemTagListSchema.xml" }, new string[1] { string.Empty });
      dtmXML.Append("<DtmChildList>");
      dtmXML.Append("</DtmChildList></FDT>");
      return dtmXML.ToString();
    }

    string IFdtTopology.CreateChild(string deviceType, string channelPath)
    {
      throw ThrowEFail();
    }

    bool IFdtTopology.DeleteChild(string systemTag, string channelPath)
    {
      throw ThrowEFail();
    }

    IDtm IFdtTopology.GetDtmForSystemTag(string systemTag)
    {
      throw ThrowEFail();
    }

    string IFdtTopology.GetDtmInfoList()
    {
      throw ThrowEFail();
    }

    bool IFdtTopology.MoveChild(string systemTag, string destinationchannelPath)
    {
      throw ThrowEFail();
    }

    bool IFdtTopology.ReleaseDtmForSystemTag(string systemTag)
    {
      throw ThrowEFail();
    }

    #endregion

    #region Future FDT Interface IDtmRedundancyEvents
    bool IDtmRedundancyEvents.OnAddedRedundantChild(string systemTag, string channelPath)
    {
      throw ThrowEFail();
    }

    bool IDtmRedundancyEvents.OnRemovedRedundantChild(string systemTag, string channelPath)
    {
      throw ThrowEFail();
    }
    #endregion

    #region Future FDT interface IDtmScanEvents
    /// <summary>
    /// Unlike IDtmEvents.OnScanResponse, which ignores the call, this interface's scan response is
    /// refused with E_FAIL.
    /// </summary>
    void IDtmScanEvents.OnScanResponse(string invokeId, string response)
    {
      throw ThrowEFail();
    }
    #endregion

    #region Future FDT  IDtmSingleInstanceDataAccessEvents

    void IDtmSingleInstanceDataAccessEvents.OnInstanceItemListChanged(string systemTag)
    {
      throw ThrowEFail();
    }

    #endregion

    #region Future FDT IDtmSingleDeviceDataAccessEvents
    void IDtmSingleDeviceDataAccessEvents.OnItemListResponse(string invokeId, string response)
    {
      throw ThrowEFail();
    }

    void IDtmSingleDeviceDataAccessEvents.OnDeviceItemListChanged(string systemTag)
    {
      throw ThrowEFail();
    }

    void IDtmSingleDeviceDataAccessEvents.OnReadResponse(string invokeId, string response)
    {
      throw ThrowEFail();
    }

    void IDtmSingleDeviceDataAccessEvents.OnWriteResponse(string invokeId, string response)
    {
      throw ThrowEFail();
    }
    #endregion

    protected virtual void OnPreparedToRelease()
    {
    }

    protected virtual void OnProgress(string systemTag, string title, short percent, bool show)
    {
    }

    protected virtual void OnDtmError(object sender, string dtmId, string message)
    {
      // Copying the delegate into a local first means that a subscriber removed between the null
      // check and the call cannot cause a NullReferenceException.
      var handler = DtmError;
      if (handler != null)
        handler(sender, dtmId, message);
    }

    private void InitBulkDataPath()
    {
      if (string.IsNullOrEmpty(_bulkDataPath))
      {
        // A new GUID folder under the user's temp path keeps each frame's bulk data apart. It is
        // created only once, because later calls find the field already set.
        _bulkDataPath = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString("D"));
      }
    }

    /// <summary>
    /// Returns the exception instead of throwing it, so callers write "throw ThrowEFail()" and the
    /// compiler knows those members never return normally.
    /// </summary>
    private static Exception ThrowEFail()
    {
      // unchecked is needed because 0x80004005 does not fit into a positive int, and
      // Marshal.GetExceptionForHR turns this E_FAIL HRESULT into a COMException.
      int eFail = unchecked((int) 0x80004005);
      return Marshal.GetExceptionForHR(eFail);
    }

    private static StringBuilder CreatePreparedStringBuilder(string[] namespaces, string[] prefixes)
    {
      // Builds an XML declaration and an FDT start tag that is closed with ">". Callers must
      // append their own content and the closing </FDT>.
      StringBuilder dtmXML = new StringBuilder("<?xml version=\"1.0\"?>");
      dtmXML.Append("<FDT");
      for (int index = 0; index < namespaces.Length; ++index)
      {
        string schemaNameSpace = namespaces[index];
        // The prefix is looked up by the same index as the namespace, so prefixes must be at least
        // as long as namespaces or an IndexOutOfRangeException follows.
        string prefix = prefixes[index];
        dtmXML.Append(" xmlns");
        // An empty prefix declares the default namespace (xmlns="..."), while a prefix such as "a"
        // yields xmlns:a="...".
        if (!string.IsNullOrEmpty(prefix))
        {
          dtmXML.Append(":");
          dtmXML.Append(prefix);          
        }
        dtmXML.Append("=\""); 
        dtmXML.Append(schemaNameSpace);
        dtmXML.Append("\"");
      }
      return dtmXML.Append(">");
    }
  }
}
