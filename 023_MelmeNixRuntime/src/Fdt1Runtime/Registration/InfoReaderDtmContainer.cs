using System;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using Fdt.DatatypesEnums;
using Fdt.Dtm;
using Fdt.InteractionManager.DtmInteractionInterface;
using Ralronex.COMInterop;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.PlatformDependent;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.Utilities.DynamicWaitEvent;

namespace MelmeNix.Runtime.Fdt1Runtime.Registration
{
  /// <summary>
  /// Starts one driver, reads its self-description and shuts it down. Use order: StartNewDtm, then
  /// GetDtmInformationXml, then ShutdownDtm.
  /// </summary>
  internal class InfoReaderDtmContainer : InfoReaderFrame
  {
    private const int ReleaseDtmTimeout = 5000;
    private readonly object _syncRoot;
    private readonly DtmCategory _dtmCategory;
    private readonly DTMThreadingModelEnum _dtmThreadingModel;
    private Fdt1SurrogateProcessWrapper _dtmProcess;
    private IFdtContainer _callbackSynchronizer;
    /// <summary>
    /// Set to null only by ShutdownDtm, so the instance cannot be started again after shutdown.
    /// </summary>
    private Win32Event _preparedToReleaseEvent;
    /// <summary>
    /// Set before PrepareToRelease and never cleared here, so progress events after that point keep
    /// resetting the event's timeout.
    /// </summary>
    private bool _waitingForPreparedToRelease;
    private bool _started;

    public InfoReaderDtmContainer(BaseAspects baseAspects,
                              DtmCategory dtmCategory,
                              DTMThreadingModelEnum dtmThreadingModel,
                              Fdt1SurrogateProcessWrapper dtmProcess)
      : base(baseAspects)
    {
      _syncRoot = new object();
      _dtmCategory = dtmCategory;
      _dtmThreadingModel = dtmThreadingModel;
      _dtmProcess = dtmProcess;

      // Each container gets a fresh GUID as the system tag handed to the driver, so the callbacks
      // it sends back name this instance.
      DtmId = System.Guid.NewGuid().ToString("D");
      DtmProgId = string.Empty;
      _preparedToReleaseEvent = new Win32Event(false);
      _started = false;
      _waitingForPreparedToRelease = false;
    }

    public IDtm Fdt12XDtmObject { get; private set; }

    /// <summary>
    /// Gets the identifier of the DTM.
    /// </summary>
    /// <value>The identifier.</value>
    public string DtmId { get; private set; }
    public string DtmProgId { get; private set; }

    /// <summary>
    /// Gets the process id if the DTM is running in a seperate process.
    /// </summary>
    public int DtmProcessId { get; private set; }

    /// <summary>
    /// Cleanup runs even when PrepareToRelease fails or returns false; that result is not used
    /// further.
    /// </summary>
    public void ShutdownDtm()
    {
      if (Fdt12XDtmObject != null)
      {
        // Reset before the call, since the driver may report progress while PrepareToRelease is
        // still running.
        _preparedToReleaseEvent.Reset();                
        bool preparedToReleaseResult;
        try
        {
          _waitingForPreparedToRelease = true;
          preparedToReleaseResult = Fdt12XDtmObject.PrepareToRelease();
        }
        catch (Exception ex)
        {
          LogEvent(LogEventTypeEnum.error, String.Format(CultureInfo.InvariantCulture, "Dtm {0} has thrown an exception ({1}) during PrepareToRelease.", DtmProgId, ex.Message));
          preparedToReleaseResult = false;
        }
        PerformCleanup();
      }
      // Disposal is under the lock and null-checked, so calling ShutdownDtm twice does nothing the
      // second time.
      lock (_syncRoot)
      {
        if (_preparedToReleaseEvent != null)
        {
          _preparedToReleaseEvent.Dispose();
          _preparedToReleaseEvent = null;
        }
      }
    }

    /// <summary>
    /// Block devices must expose IBtmInformation and all others IDtmInformation. A driver that
    /// lacks the matching interface causes a RuntimeFrameException, as does a driver that was never
    /// started.
    /// </summary>
    public string GetDtmInformationXml()
    {
      if (IsBlockDevice)
      {
        var btmInformation = Fdt12XDtmObject as IBtmInformation;
        if (btmInformation == null)
        {
          throw new RuntimeFrameException(this, DTMContainerResources.DTMContainerBase059);
        }
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase072);
        return btmInformation.GetInformation();
      }
      var dtmInformation = Fdt12XDtmObject as IDtmInformation;
      if (dtmInformation == null)
      {
        throw new RuntimeFrameException(this, DTMContainerResources.DTMContainerBase051);
      }
      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMContainerBase044);
      return dtmInformation.GetInformation();
    }

    /// <summary>
    /// Calling again after a successful start does nothing. If any step fails, the partly built
    /// driver is released before the exception is rethrown.
    /// </summary>
    public void StartNewDtm(Fdt12xTypeInfoProvider dtmDeviceTypeInfo)
    {
      if (_started)
      {
        return;
      }
      try
      {
        // The order is fixed: create the COM object, initialise its persistence, then hand over
        // the callback host.
        StateNotExistingToUp(dtmDeviceTypeInfo);
        StateUpToNewCreated();
        StateNewCreatedToNewEnabled();
        _started = true;
      }
      catch (Exception)
      {
        PerformCleanup();
        throw;
      }
    }

    #region FDT Interface IFdtContainerEvents
    /// <summary>
    /// Left empty on purpose; see below.
    /// </summary>
    protected override void OnPreparedToRelease()
    {
      // Calling the WaitHandle.Set method in this handler caused an issue.Most of the time it is possible that
      // the calling thread gets suspended after the PrepareToRelease method return because the OnPreparedToRelease is running in 
      // the current thread. This can cause a deadlock because the WaitHandle.Set method may do some processing before returning.
      // For example, while extracting flash data a call to the GetData is made, which in turn calls the UserDialog. The
      // UserDialog callback is forwarded to the UIHost, which must process the message in a form. This operation leads to a stack
      // overflow. If the thread that calls the WaitHandle.Wait reads from the event queue, this issue can also cause a deadlock inside
      // the WaitHandle.Wait, because no event is retrieved which can cause the thread to exit WaitHandle.Wait.
    }

    protected override void OnProgress(string systemTag, string title, short percent, bool show)
    {
      // Progress during release shows the driver is still working, so the wait timeout is pushed
      // back instead of expiring.
      if (_waitingForPreparedToRelease)
      {
        _preparedToReleaseEvent.ResetTimeout();
      }
    }
    #endregion

    /// <summary>
    /// Releases the COM object and, for the process-pool and per-type models, shuts down the helper
    /// process created for it. A shared process is left running.
    /// </summary>
    private void PerformCleanup()
    {
      bool isWaitNeeded = false;
      try
      {
        _started = false;

        if (_callbackSynchronizer != null)
        {
          _callbackSynchronizer = null;
        }
        if (Fdt12XDtmObject != null)
        {
          ComObjectHelper.ReleaseComObject(Fdt12XDtmObject);
          Fdt12XDtmObject = null;
        }

        // The threading model is checked inside the try block, so a failure from an earlier step
        // still skips the process shutdown.
        if (_dtmThreadingModel == DTMThreadingModelEnum.dtmProcessPool || _dtmThreadingModel == DTMThreadingModelEnum.processPerDtmType)
        {
          if (_dtmProcess != null)
          {
            _dtmProcess.Shutdown(false);
          }
          _dtmProcess = null;
        }
      }
      catch (Exception)
      {
        // Any failure during release counts as a failed shutdown. The helper process is then
        // killed by id as a last resort.
        isWaitNeeded = true;
      }

      if (isWaitNeeded && (_dtmThreadingModel == DTMThreadingModelEnum.dtmProcessPool || _dtmThreadingModel == DTMThreadingModelEnum.processPerDtmType))
      {
        try
        {
          // DtmProcessId is 0 if no helper process was started. The lookup then throws and the
          // catch absorbs it.
          var process = Process.GetProcessById(DtmProcessId);
          process.Kill();
        }
        catch
        {
          // We don't care about the exception, because we have already finished
          // our work. It could be, that the process has already exited in the
          // meantime.
        }
      }
    }

    private void StateNewCreatedToNewEnabled()
    {
      // The callback proxy is created on its own thread so driver callbacks reach this frame
      // through it rather than directly.
      _callbackSynchronizer = NativeUtilities.CreateDtmCallbackSynchronizerInThread(this);

      // Drivers that support IDtm2 receive the FDT 1.2.1 environment description as well; all
      // others get the plain Environment call.
      if (Fdt12XDtmObject is IDtm2)
      {
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMStateMachine069);
        var envXml = XmlFunctions.CreateDtmEnvironmentInformationXml(FDTVersion.FdtVersion121);

        var environment = ((IDtm2) Fdt12XDtmObject).Environment2(DtmId, _callbackSynchronizer, envXml);
        // A false result is treated as a refused start, just like an exception.
        if (!environment)
        {
          throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine017);
        }
      }
      else
      {
        var resourceItem = (IsBlockDevice) ? DTMContainerResources.DTMStateMachine058 : DTMContainerResources.DTMStateMachine043;
        LogEvent(LogEventTypeEnum.fdtInfo, resourceItem);

        var environment = Fdt12XDtmObject.Environment(DtmId, _callbackSynchronizer);
        if (!environment)
        {
          throw new DTMStartException(this, DtmId, DTMContainerResources.DTMStateMachine013);
        }
      }
    }

    internal bool IsBlockDevice
    {
      get { return _dtmCategory == DtmCategory.Block; }
    }

    /// <summary>
    /// Persistent-stream initialisation is preferred over the property bag. A driver with neither
    /// cannot be given a new data set and is rejected.
    /// </summary>
    private void StateUpToNewCreated()
    {
      var comInterface1 = Fdt12XDtmObject as UCOMIPersistStreamInit;
      if (comInterface1 != null)
      {
        var fmt1 = DTMContainerResources.DTMPersistence022;
        LogEvent(LogEventTypeEnum.fdtInfo, fmt1);
        comInterface1.InitNew();
        return;
      }

      var comInterface2 = Fdt12XDtmObject as UCOMIPersistPropertyBag;
      if (comInterface2 != null)
      {
        var fmt2 = DTMContainerResources.DTMPersistence022;
        LogEvent(LogEventTypeEnum.fdtInfo, fmt2);
        comInterface2.InitNew();
        return;
      }

      throw new DTMFunctionNotSupportedException(this, Guid.Empty.ToString("D"), DTMContainerResources.DTMPersistence002);
    }

    private void StateNotExistingToUp(Fdt12xTypeInfoProvider dtmDeviceTypeInfo)
    {
      string dtmProgID = dtmDeviceTypeInfo.DtmProgId;
      DtmProgId = dtmProgID;

      switch (_dtmThreadingModel)
      {
        case DTMThreadingModelEnum.inProcess:
        // Unknown threading models fall back to in-process creation.
        default:
          string comID = DTMContainerResources.DTMStateMachine040 + DTMContainerResources.BlankString + dtmProgID;
          LogEvent(LogEventTypeEnum.fdtInfo, comID);
          Fdt12XDtmObject = (IDtm) NativeUtilities.CreateComObjectInThread(dtmProgID);
          break;

        case DTMThreadingModelEnum.dtmProcessPool:
        // Both pool variants get a newly created helper process, which PerformCleanup shuts down
        // again.
        case DTMThreadingModelEnum.processPerDtmType:
          string comProcessID = DTMContainerResources.DTMStateMachine042 + DTMContainerResources.BlankString + dtmProgID;
          LogEvent(LogEventTypeEnum.fdtInfo, comProcessID);

          var fdtSurrogateFactory = IocContainer.Resolve<IFdt1SurrogateFactory>();
          _dtmProcess = fdtSurrogateFactory.CreateFdt1Surrogate();
          DtmProcessId = _dtmProcess.SurrogateController.ProcessId;
          Fdt12XDtmObject = (IDtm) _dtmProcess.SurrogateController.CreateDtmInstance(dtmProgID);
          break;

        case DTMThreadingModelEnum.sharedProcess:
          var comSurrogateID = DTMContainerResources.DTMStateMachine070 + DTMContainerResources.BlankString + dtmProgID;
          LogEvent(LogEventTypeEnum.fdtInfo, comSurrogateID);
          // Shared mode reuses the process passed into the constructor, which must not be null
          // here.
          DtmProcessId = _dtmProcess.SurrogateController.ProcessId;
          Fdt12XDtmObject = (IDtm) _dtmProcess.SurrogateController.CreateDtmInstance(dtmProgID);
          break;
      }
    }

  }
}
