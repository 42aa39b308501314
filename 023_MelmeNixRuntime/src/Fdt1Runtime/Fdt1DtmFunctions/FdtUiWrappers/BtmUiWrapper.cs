/*
 * Adapts a block-type manager's ActiveX control to the common Init and PrepareToRelease wrapper
 * shape. A failed or throwing initialization becomes a returned DTMException, and a throwing
 * release request becomes false, so callers check results instead of catching COM exceptions.
 */
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using System;
using System.Globalization;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers
{
  internal class BtmUiWrapper : BaseAspects, IFdtUiWrapper
  {
    private readonly string _dtmId;

    private readonly IBtm _btm;

    private readonly IBtmActiveXControl _btmActiveXControl;

    internal BtmUiWrapper(BaseAspects baseAspects, string dtmId, IBtm btm, IBtmActiveXControl btmActiveXControl) : base(baseAspects)
    {
      _dtmId = dtmId;
      _btm = btm;
      _btmActiveXControl = btmActiveXControl;
    }

    /// <summary>
    /// Returns null on success; the caller decides whether to throw the returned exception.
    /// </summary>
    public DTMException Init(string invokeId, string functionCall)
    {
      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer020);

      // Starts false so that an exception thrown by Init leaves it false and falls through to the
      // failure result.
      bool initResult = false;

      try
      {
        initResult = _btmActiveXControl.Init(invokeId, functionCall, _btm);

        string message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMActiveXContainer026, initResult);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }
      catch (Exception)
      {
      }

      if (!initResult)
      {
        return new DTMException(this, _dtmId, DTMContainerResources.DTMActiveXContainer021);
      }

      return null;
    }

    public bool PrepareToRelease()
    {
      try
      {
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer022);
        return _btmActiveXControl.PrepareToRelease();
      }
      catch (Exception ex)
      {
        LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
        return false;
      }
    }
  }
}
