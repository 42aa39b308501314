using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions
{
  /// <summary>
  /// This is a container for a DTM application. This type is required if a DTM uses an IDtmApplication.
  /// </summary>
  internal sealed class DtmApplicationContainer : DtmGuiContainerBase
  {
    /// <summary>
    /// Initializes a new instance of the <see cref="DtmApplicationContainer"/> class for a DtmApplication.
    /// </summary>
    /// <param name="dtmContainerCallback">The DTM container instance.</param>
    /// <param name="dtmObject">The DTM instance.</param>
    /// <param name="dtmDeviceTypeInfo">Type info of the DTM instance.</param>
    /// <param name="timeout">General FDT timeout.</param>
    public DtmApplicationContainer(DtmFunctions dtmContainerCallback, IDtm dtmObject, TypeInfoProvider dtmDeviceTypeInfo, int timeout)
      : base(dtmContainerCallback, dtmObject, dtmDeviceTypeInfo, timeout)
    {
      // A new identifier is created for every application start and is used again for
      // ExitApplication.
      InvokeId = System.Guid.NewGuid().ToString();
    }
    /// <summary>
    /// Opens the DTM application modeless.
    /// </summary>
    /// <param name="functionCall">The functionCall.</param>
    /// <param name="caption">The caption.</param>
    public void StartDtmApplication(string functionCall, string caption)
    {
      IDtmApplication dtmApplicationObject = DtmObject as IDtmApplication;

      if (dtmApplicationObject == null)
      {
        // Only DTMs implementing IDtmApplication can run as standalone applications.
        throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMAppContainer001);
      }

      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMAppContainer002);

      bool ret;

      try
      {
        // COM failures are wrapped, and a false return is reported as a separate DTM error.
        ret = dtmApplicationObject.StartApplication(InvokeId, functionCall, caption);
      }
      catch (System.Exception ex)
      {
        throw new DTMException(this, DtmId, DTMContainerResources.DTMAppContainer004, ex);
      }

      if (!ret)
      {
        throw new DTMException(this, DtmId, DTMContainerResources.DTMAppContainer003);
      }

      // Notify the parent that the DTM UI was opened. This is only relevant when the GUI was requested via IFdt1.OpenModal.
      DtmContainer.OnDtmUiOpened(InvokeId);
    }

    /// <summary>
    /// Exits the DTM application.
    /// </summary>
    /// <param name="forced">if set to <c>true</c> no exception will be thrown in case of fatal errors.</param>
    public void ExitApplication(bool forced)
    {
      IDtmApplication dtmApplicationObject = DtmObject as IDtmApplication;

      if (dtmApplicationObject == null)
      {
        throw new DTMFunctionNotSupportedException(this, DtmId, DTMContainerResources.DTMAppContainer001);
      }

      // The wait handle is created before ExitApplication, so a close notification sent during
      // that call is not lost.
      MakeWaitHandle();

      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMAppContainer006);

      try
      {
        bool exitApplicationResult = dtmApplicationObject.ExitApplication(InvokeId);

        if (!exitApplicationResult)
        {
          // A false result is thrown inside the try, so the catch below handles it like any other
          // failure.
          throw new DTMException(this, DtmId, DTMContainerResources.DTMAppContainer007);
        }
      }
      catch (System.Exception ex)
      {
        if (!forced)
        {
          throw new DTMException(this, DtmId, DTMContainerResources.DTMAppContainer009, ex);
        }

        LogEvent(LogEventTypeEnum.exception, DTMContainerResources.DTMAppContainer008, ex);
      }

      // A forced exit still waits for the close notification or the timeout, even after a failure.
      WaitForEnd(forced);
    }

    protected override void Dispose(bool dispose)
    {
      base.Dispose(dispose);

      if (dispose)
      {
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMAppContainer005);
      }
    }

    /// <summary>
    /// A standalone application owns its window, so this container has nothing to focus.
    /// </summary>
    public override void RequestFocus()
    {
    }

    protected override void ReleaseResources()
    {
    }
  }
}
