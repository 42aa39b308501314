/*
 * Chooses and builds the UI wrapper that matches an already loaded ActiveX control by testing
 * which COM interfaces the control implements. For type managers it branches on whether the DTM is
 * a block device. For channels it prefers the second channel interface when the control has it. A
 * control lacking the required interface produces DTMFunctionNotSupportedException, and in the
 * type-manager branches ComEnvironmentValidator.ValidateFdt100Component is called first.
 */
using System;
using Ralronex.Fdt100;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt1Runtime.Fdt1DtmFunctions.FdtUiWrappers
{
  internal class FdtUiWrapperFactory : BaseAspects
  {
    internal FdtUiWrapperFactory(BaseAspects baseAspects) : base(baseAspects)
    {
    }

    internal IFdtUiWrapper CreateTypeManagerUiWrapper(DtmFunctions dtmContainer, object uiControl)
    {
      if (dtmContainer == null)
      {
        throw new ArgumentNullException("dtmContainer");
      }

      if (uiControl == null)
      {
        throw new ArgumentNullException("uiControl");
      }

      IFdtUiWrapper uiWrapper;
      string dtmId = dtmContainer.DtmId;
      // The same DTM object is given to either wrapper; the block branch passes it on through an
      // as-cast to IBtm.
      IDtm dtm = dtmContainer.Fdt12XDtmObject;

      if (dtmContainer.IsBlockDevice)
      {
        IBtmActiveXControl btmActiveXControl = uiControl as IBtmActiveXControl;
        if (btmActiveXControl == null)
        {
          MelmeNix.Runtime.ComponentImplementation.Utilities.ComEnvironmentValidator.ValidateFdt100Component();
          throw new DTMFunctionNotSupportedException(this, dtmId, DTMContainerResources.DTMActiveXContainer019);
        }

        uiWrapper = new BtmUiWrapper(this, dtmId, dtm as IBtm, btmActiveXControl);
      }
      else
      {
        IDtmActiveXControl dtmActiveXControl = uiControl as IDtmActiveXControl;
        if (dtmActiveXControl == null)
        {
          MelmeNix.Runtime.ComponentImplementation.Utilities.ComEnvironmentValidator.ValidateFdt100Component();
          throw new DTMFunctionNotSupportedException(this, dtmId, DTMContainerResources.DTMActiveXContainer006);
        }

        uiWrapper = new DtmUiWrapper(this, dtmId, dtm, dtmActiveXControl);
      }

      return uiWrapper;
    }

    internal IFdtUiWrapper CreateChannelUiWrapper(string dtmId, IFdtChannel channel, object uiControl)
    {
      IFdtChannelActiveXControl channelActiveXControl = uiControl as IFdtChannelActiveXControl;
      if (channelActiveXControl == null)
      {
        throw new DTMFunctionNotSupportedException(this, dtmId, DTMContainerResources.DTMActiveXContainer009);
      }

      IFdtUiWrapper uiWrapper;
      // Checked after the base interface test, so a control that does not implement
      // IFdtChannelActiveXControl has already been rejected above, even if it offers the second
      // interface.
      IFdtChannelActiveXControl2 channelActiveXControl2 = uiControl as IFdtChannelActiveXControl2;

      // Example: a control implementing both channel interfaces gets FdtChannelUiWrapper2 and so
      // initializes through Init2 with the function call.
      if (channelActiveXControl2 != null)
      {
        uiWrapper = new FdtChannelUiWrapper2(this, dtmId, channel, channelActiveXControl2);
      }
      else
      {
        uiWrapper = new FdtChannelUiWrapper(this, dtmId, channel, channelActiveXControl);
      }

      return uiWrapper;
    }
  }
}
