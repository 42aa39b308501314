/*
 * Wraps channel UIs that implement the second channel interface, whose Init2 also receives the
 * dialog name; everything else, including PrepareToRelease, comes from FdtChannelUiWrapper.
 */
using System;
using System.Globalization;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers
{
    internal class FdtChannelUiWrapper2 : FdtChannelUiWrapper
    {
        private readonly IFdtChannelActiveXControl2 _fdtUiObject;

        /// <summary>
        /// The same object is handed to the base class as IFdtChannelActiveXControl so the
        /// inherited PrepareToRelease has a target; the factory builds this class only for objects
        /// that implement both interfaces.
        /// </summary>
        internal FdtChannelUiWrapper2(IBaseAspects baseAspects, string dtmId, IFdtChannel fdtObject, IFdtChannelActiveXControl2 fdtUiObject)
            : base(baseAspects, dtmId, fdtObject, fdtUiObject as IFdtChannelActiveXControl)
        {
            _fdtUiObject = fdtUiObject;
        }

        public override DTMException Init(string invokeId, string dialogName)
        {
            LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer023);

            bool result = false;
            try
            {
                // Unlike the base Init, this call forwards dialogName.
                result = _fdtUiObject.Init2(invokeId, dialogName, DtmChannel);
                var info = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMActiveXContainer028, result);
                LogEvent(LogEventTypeEnum.Command, info);
            }
            catch (Exception)
            {
                // Checked 20100720 (npwin021551)
                // The Init method has an "undocumented" exception flow. If the UI
                // is closed within the init call, the com exception E_FAIL is thrown.
            }
            // Success returns null, and a failure returns a DTMException with its own resource
            // text.
            if (result)
            {
                return null;
            }
            return new DTMException(this, DtmId, DtmContainerResources.DTMActiveXContainer024);
        }
    }
}
