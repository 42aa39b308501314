/*
 * Extends the channel wrapper for controls that offer Init2, which also receives the function
 * call. PrepareToRelease and the stored id and channel come from the base class.
 */
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using System;
using System.Globalization;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers
{
  internal class FdtChannelUiWrapper2 : FdtChannelUiWrapper
  {
    private readonly IFdtChannelActiveXControl2 _channelActiveXControl;

    /// <summary>
    /// The base receives the control through the older interface for its PrepareToRelease, while
    /// this class keeps the typed reference for Init2.
    /// </summary>
    internal FdtChannelUiWrapper2(BaseAspects baseAspects, string dtmId, IFdtChannel dtmChannel, IFdtChannelActiveXControl2 channelActiveXControl) : base(baseAspects, dtmId, dtmChannel, channelActiveXControl as IFdtChannelActiveXControl)
    {
      _channelActiveXControl = channelActiveXControl;
    }

    public override DTMException Init(string invokeId, string functionCall)
    {
      LogEvent(LogEventTypeEnum.fdtInfo, DTMContainerResources.DTMActiveXContainer023);

      // Stays false when Init2 throws, so that case returns the failure exception.
      bool initResult = false;

      try
      {
        initResult = _channelActiveXControl.Init2(invokeId, functionCall, DtmChannel);

        string message = string.Format(CultureInfo.InvariantCulture, DTMContainerResources.DTMActiveXContainer028, initResult);
        LogEvent(LogEventTypeEnum.fdtInfo, message);
      }
      catch (Exception)
      {
      }

      if (!initResult)
      {
        return new DTMException(this, DtmId, DTMContainerResources.DTMActiveXContainer024);
      }

      return null;
    }
  }
}
