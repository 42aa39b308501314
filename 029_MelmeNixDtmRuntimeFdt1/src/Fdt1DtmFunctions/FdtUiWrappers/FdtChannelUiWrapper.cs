/*
 * Adapts a channel ActiveX UI to IFdtUiWrapper for the channel object given by the factory. Init
 * hands the invoke id and the channel to the control, and it is virtual so that
 * FdtChannelUiWrapper2 can use the newer call. PrepareToRelease is shared by both classes.
 */
using System;
using System.Globalization;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers
{
    internal class FdtChannelUiWrapper : BaseAspectsFdt1, IFdtUiWrapper
    {
        private readonly IFdtChannelActiveXControl _fdtUiObject;

        internal FdtChannelUiWrapper(IBaseAspects baseAspects, string dtmId, IFdtChannel fdtObject, IFdtChannelActiveXControl fdtUiObject)
            : base(baseAspects)
        {
            DtmId = dtmId;
            DtmChannel = fdtObject;
            _fdtUiObject = fdtUiObject;
        }

        #region [ IFdtUiWrapper Members ]

        /// <summary>
        /// Protected so that FdtChannelUiWrapper2 can build its error and pass the channel to
        /// Init2.
        /// </summary>
        protected string DtmId { get; private set; }

        protected IFdtChannel DtmChannel { get; private set; }

        #endregion [ IFdtUiWrapper Members ]

        #region [ IFdtUiWrapper Members ]

        public virtual DTMException Init(string invokeId, string dialogName)
        {
            LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer010);

            bool result = false;
            try
            {
                // This interface's Init takes no dialog name, so dialogName is unused here.
                result = _fdtUiObject.Init(invokeId, DtmChannel);
                var info = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMActiveXContainer027, result);
                LogEvent(LogEventTypeEnum.Command, info);
            }
            catch (Exception)
            {
                // Checked 20100720 (npwin021551)
                // The Init method has an "undocumented" exception flow. If the UI
                // is closed within the init call, the com exception E_FAIL is thrown.
            }
            // Null means success; a false result or a swallowed exception yields a DTMException.
            if (result)
            {
                return null;
            }
            return new DTMException(this, DtmId, DtmContainerResources.DTMActiveXContainer011);
        }

        public bool PrepareToRelease()
        {
            try
            {
                LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer014);
                return _fdtUiObject.PrepareToRelease();
            }
            catch (Exception ex)
            {
                // The exception is logged and reported as false, which the container treats as a
                // refused release.
                LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
                return false;
            }
        }

        #endregion [ IFdtUiWrapper Members ]
    }
}
