/*
 * Wraps a channel ActiveX control for the shared wrapper interface. Unlike the DTM variants, Init
 * hands the control only the invoke id and the channel and ignores the function call. Init is
 * virtual so a subclass can substitute a richer call while reusing PrepareToRelease and the
 * protected DtmId and DtmChannel.
 */
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using System;
using System.Globalization;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers
{
  internal class FdtChannelUiWrapper : BaseAspects, IFdtUiWrapper
  {
    private readonly IFdtChannelActiveXControl _channelActiveXControl;

    internal FdtChannelUiWrapper(BaseAspects baseAspects, string dtmId, IFdtChannel dtmChannel, IFdtChannelActiveXControl channelActiveXControl) : base(baseAspects)
    {
      DtmId = dtmId;
      DtmChannel = dtmChannel;
      _channelActiveXControl = channelActiveXControl;
    }

    protected string DtmId { get; private set; }

    protected IFdtChannel DtmChannel { get; private set; }

    /// <summary>
    /// Virtual so a derived wrapper can call a newer initialization entry point; the functionCall
    /// argument is not used here.
    /// </summary>
    public virtual DTMException Init(string invokeId, string functionCall)
    {
      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer010);

      bool initResult = false;

      try
      {
        initResult = _channelActiveXControl.Init(invokeId, DtmChannel);

        string message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMActiveXContainer027, initResult);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }
      catch (Exception)
      {
      }

      if (!initResult)
      {
        return new DTMException(this, DtmId, DTMContainerResources.DTMActiveXContainer011);
      }

      return null;
    }

    /// <summary>
    /// Any exception from the control is logged and reported as false, the same result as a
    /// refusal.
    /// </summary>
    public bool PrepareToRelease()
    {
      try
      {
        LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer014);
        return _channelActiveXControl.PrepareToRelease();
      }
      catch (Exception ex)
      {
        LogEvent(LogEventTypeEnum.exception, ex.Message, ex);
        return false;
      }
    }
  }
}
