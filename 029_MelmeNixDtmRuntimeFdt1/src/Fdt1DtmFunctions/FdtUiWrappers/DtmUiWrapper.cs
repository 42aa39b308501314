/*
 * Adapts a device ActiveX UI to IFdtUiWrapper. Init hands the invoke id, the dialog name and the
 * IDtm object to the control's Init, and PrepareToRelease asks the control whether it may be
 * released. Control failures are turned into a returned DTMException or a false result instead of
 * an exception.
 */
using System;
using System.Globalization;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.FdtUiWrappers
{
    internal class DtmUiWrapper : BaseAspectsFdt1, IFdtUiWrapper
    {
        private readonly string _dtmId;
        private readonly IDtm _fdtObject;
        private readonly IDtmActiveXControl _fdtUiObject;

        internal DtmUiWrapper(IBaseAspects baseAspects, string dtmId, IDtm fdtObject, IDtmActiveXControl fdtUiObject)
            : base(baseAspects)
        {
            _dtmId = dtmId;
            _fdtObject = fdtObject;
            _fdtUiObject = fdtUiObject;
        }

        #region [ IFdtUiWrapper Members ]

        public DTMException Init(string invokeId, string dialogName)
        {
            LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer007);

            // Stays false when the control's Init throws, so an exception is treated the same as a
            // false result.
            bool result = false;
            try
            {
                result = _fdtUiObject.Init(invokeId, dialogName, _fdtObject);
                var info = string.Format(CultureInfo.InvariantCulture, DtmContainerResources.DTMActiveXContainer025, result);
                LogEvent(LogEventTypeEnum.Command, info);
            }
            catch (Exception)
            {
                // Checked 20100720 (npwin021551)
                // The Init method has an "undocumented" exception flow. If the UI
                // is closed within the init call, the com exception E_FAIL is thrown.
            }
            // Returns null on success; otherwise the caller receives a DTMException to throw.
            if (result)
            {
                return null;
            }
            return new DTMException(this, _dtmId, DtmContainerResources.DTMActiveXContainer008);
        }

        public bool PrepareToRelease()
        {
            try
            {
                LogEvent(LogEventTypeEnum.Command, DtmContainerResources.DTMActiveXContainer013);
                return _fdtUiObject.PrepareToRelease();
            }
            catch (Exception ex)
            {
                // Any exception is logged and turned into false, so the close logic sees a
                // refusal.
                LogEvent(LogEventTypeEnum.Error, ex.Message, ex);
                return false;
            }
        }

        #endregion [ IFdtUiWrapper Members ]
    }
}
