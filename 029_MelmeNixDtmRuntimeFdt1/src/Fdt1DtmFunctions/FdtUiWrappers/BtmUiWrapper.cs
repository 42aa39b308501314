/*
 * Adapts a block-type ActiveX UI to IFdtUiWrapper. Init passes the invoke id, the dialog name and
 * the IBtm object to the control, and PrepareToRelease asks the control whether it may be
 * released. Failures of those control calls come back as a returned DTMException or a false
 * result, not as thrown exceptions.
 */
using System;
using System.Globalization;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers
{
    internal class BtmUiWrapper : BaseAspectsFdt1, IFdtUiWrapper
    {
        private readonly string _dtmId;
        private readonly IBtm _fdtObject;
        private readonly IBtmActiveXControl _fdtUiObject;

        internal BtmUiWrapper(IBaseAspects baseAspects, string dtmId, IBtm fdtObject, IBtmActiveXControl fdtUiObject)
            : base(baseAspects)
        {
            _dtmId = dtmId;
            _fdtObject = fdtObject;
            _fdtUiObject = fdtUiObject;
        }

        #region [ IFdtUiWrapper Members ]

        public DTMException Init(string invokeId, string dialogName)
        {
            LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer020);

            // Starts as false, so a call that throws counts as a failed Init.
            bool result = false;
            try
            {
                result = _fdtUiObject.Init(invokeId, dialogName, _fdtObject);
                var info = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMActiveXContainer026, result);
                LogEvent(LogEventTypeEnum.Command, info);
            }
            catch (Exception)
            {
                // Checked 20100720 (npwin021551)
                // The Init method has an "undocumented" exception flow. If the UI
                // is closed within the init call, the com exception E_FAIL is thrown.
            }
            // Null means success; a false result or a swallowed exception yields a DTMException
            // that the caller throws.
            if (result)
            {
                return null;
            }
            return new DTMException(this, _dtmId, DtmContainerResources.DTMActiveXContainer021);
        }

        public bool PrepareToRelease()
        {
            try
            {
                LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer022);
                return _fdtUiObject.PrepareToRelease();
            }
            catch (Exception ex)
            {
                // The error is logged and reported as false, which the container treats as a
                // refused release.
                LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
                return false;
            }
        }

        #endregion [ IFdtUiWrapper Members ]
    }
}
