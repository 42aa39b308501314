/*
 * Wraps a DTM's own ActiveX control behind the shared wrapper interface. Init passes the invoke
 * id, the function call and the DTM object to the control. Both methods turn failures into
 * results, a DTMException or false, instead of letting exceptions propagate.
 */
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using System;
using System.Globalization;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers
{
  internal class DtmUiWrapper : BaseAspects, IFdtUiWrapper
  {
    private readonly string _dtmId;

    private readonly IDtm _dtm;

    private readonly IDtmActiveXControl _dtmActiveXControl;

    internal DtmUiWrapper(BaseAspects baseAspects, string dtmId, IDtm dtm, IDtmActiveXControl dtmActiveXControl) : base(baseAspects)
    {
      _dtmId = dtmId;
      _dtm = dtm;
      _dtmActiveXControl = dtmActiveXControl;
    }

    public DTMException Init(string invokeId, string functionCall)
    {
      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer007);

      // Kept false if Init throws, so an exception and a false return both yield the same
      // DTMException.
      bool initResult = false;

      try
      {
        initResult = _dtmActiveXControl.Init(invokeId, functionCall, _dtm);

        string message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMActiveXContainer025, initResult);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }
      catch (Exception)
      {
      }

      if (!initResult)
      {
        return new DTMException(this, _dtmId, DTMContainerResources.DTMActiveXContainer008);
      }

      return null;
    }

    /// <summary>
    /// A false result can come from the control refusing or from an exception; only the exception
    /// case is logged as such.
    /// </summary>
    public bool PrepareToRelease()
    {
      try
      {
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer013);
        return _dtmActiveXControl.PrepareToRelease();
      }
      catch (Exception ex)
      {
        LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
        return false;
      }
    }
  }
}
