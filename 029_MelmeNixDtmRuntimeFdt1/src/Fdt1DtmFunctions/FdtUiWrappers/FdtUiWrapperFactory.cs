/*
 * Chooses the IFdtUiWrapper for a loaded ActiveX UI by testing which FDT interfaces the object
 * implements. The type-manager path chooses between a block UI and a device UI by the container's
 * IsBlockDevice flag, and the channel path prefers the second channel interface. When a required
 * interface is missing, the method throws DTMFunctionNotSupportedException.
 */
using System;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Extensions;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers
{
    internal class FdtUiWrapperFactory : BaseAspectsFdt1
    {
        internal FdtUiWrapperFactory(IBaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        internal IFdtUiWrapper CreateTypeManagerUiWrapper(DtmFunctions dtmContainer, object dtmUserInterface)
        {
            if (dtmContainer == null)
            {
                throw new ArgumentNullException("dtmContainer");
            }
            if (dtmUserInterface == null)
            {
                throw new ArgumentNullException("dtmUserInterface");
            }

            IFdtUiWrapper result;

            string dtmId = dtmContainer.DtmId;
            // The same DTM object serves both branches; the block branch casts it to IBtm.
            IDtm dtmObject = dtmContainer.Fdt12XDtmObject;

            // Example: a block device whose UI implements IBtmActiveXControl gets a BtmUiWrapper;
            // a device UI instead needs IDtmActiveXControl and gets a DtmUiWrapper.
            if (dtmContainer.IsBlockDevice)
            {
                var wrapper = dtmUserInterface as IBtmActiveXControl;
                if (wrapper == null)
                {
                    // In DTM FDT 1.2.0 there is no gui interface, which is supported by a BTM.
                    // Instead a DTM UI is supported and a wrapper is added to map the DTM UI to a BTM UI.
                    // Check to see if the component supports the necessary interface.
                    ComEnvironmentValidator.ValidateFdt100Component();
                    // The component validation runs before this exception is thrown.
                    throw new DTMFunctionNotSupportedException(this, dtmId, DtmContainerResources.DTMActiveXContainer019);
                }

                result = new BtmUiWrapper(this, dtmId, dtmObject as IBtm, wrapper);
            }
            else
            {
                var wrapper = dtmUserInterface as IDtmActiveXControl;
                if (wrapper == null)
                {
                    // In FDT-GUI 1.2.0 check to see if the component supports the necessary interface.
                    ComEnvironmentValidator.ValidateFdt100Component();
                    throw new DTMFunctionNotSupportedException(this, dtmId, DtmContainerResources.DTMActiveXContainer006);
                }

                result = new DtmUiWrapper(this, dtmId, dtmObject, wrapper);
            }
            return result;
        }

        internal IFdtUiWrapper CreateChannelUiWrapper(string dtmId, IFdtChannel dtmObject, object dtmUserInterface)
        {
            // The base channel interface is required even when the second one is present, so an
            // object with only IFdtChannelActiveXControl2 is rejected here.
            var wrapper = dtmUserInterface as IFdtChannelActiveXControl;
            if (wrapper == null)
            {
                throw new DTMFunctionNotSupportedException(this, dtmId, DtmContainerResources.DTMActiveXContainer009);
            }

            IFdtUiWrapper result;
            // When the object also implements the second interface, FdtChannelUiWrapper2 is used
            // so that Init receives the dialog name.
            var wrapper2 = dtmUserInterface as IFdtChannelActiveXControl2;
            if (wrapper2 != null)
            {
                result = new FdtChannelUiWrapper2(this, dtmId, dtmObject, wrapper2);
            }
            else
            {
                result = new FdtChannelUiWrapper(this, dtmId, dtmObject, wrapper);
            }
            return result;
        }
    }
}
