/*
 * Starts and stops the DTM's own application, rather than an embedded control, through the
 * IDtmApplication interface of the DTM object. StartDtmApplication passes the GUID invoke id made
 * in the constructor and reports the UI as opened on success. ExitApplication arms the base wait
 * event, asks the DTM to exit with the same id, and waits for OnApplicationClosed or a timeout.
 */
using System;
using Ralronex.Fdt100;
using MelmeNix.DtmRuntime.Fdt1.Extensions;
using MelmeNix.DtmRuntime.Fdt1.Project;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions
{
    internal sealed class DtmApplicationContainer : DtmGuiContainerBase
    {
        public DtmApplicationContainer(DtmFunctions dtmContainer, IDtm dtm, ITypeInfoProvider typeInfoProvider, int dtmId)
            : base(dtmContainer, dtm, typeInfoProvider, dtmId)
        {
            InvokeId = Guid.NewGuid().ToString();
        }

        #region [ Public Methods ]

        public void StartDtmApplication(string progID, string manufacturerID)
        {
            // Both start and exit require the DTM object to implement IDtmApplication; otherwise
            // DTMFunctionNotSupportedException is thrown.
            var startupApplication = DtmObject as IDtmApplication;
            if (startupApplication == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, Resources.DtmContainerResources.DTMAppContainer001);
            }

            LogEvent(LogEventTypeEnum.Command, Resources.DtmContainerResources.DTMAppContainer002);
            bool result;
            try
            {
                // A thrown exception is wrapped in a DTMException, and a false return raises its
                // own DTMException, so OnDtmUiOpened is reached only on success.
                result = startupApplication.StartApplication(InvokeId, progID, manufacturerID);
            }
            catch (Exception ex)
            {
                throw new DTMException(this, DtmId, Resources.DtmContainerResources.DTMAppContainer004, ex);
            }

            if (!result)
            {
                throw new DTMException(this, DtmId, Resources.DtmContainerResources.DTMAppContainer003);
            }

            DtmContainer.OnDtmUiOpened(InvokeId);
        }

        #endregion [ Public Methods ]

        #region [ IApplicationWindowController Members ]

        public void ExitApplication(bool isForced)
        {
            var startupApplication = DtmObject as IDtmApplication;
            if (startupApplication == null)
            {
                throw new DTMFunctionNotSupportedException(this, DtmId, Resources.DtmContainerResources.DTMAppContainer001);
            }

            // Created before the exit call, so a close signal raised during that call is not lost.
            MakeWaitHandle();
            LogEvent(LogEventTypeEnum.Command, Resources.DtmContainerResources.DTMAppContainer006);
            try
            {
                // A false return throws inside the try, so the catch handles it like any other
                // failure: wrapped and rethrown when not forced, only logged when forced.
                if (!startupApplication.ExitApplication(InvokeId))
                {
                    throw new DTMException(this, DtmId, Resources.DtmContainerResources.DTMAppContainer007);
                }
            }
            catch (Exception ex)
            {
                if (!isForced)
                {
                    throw new DTMException(this, DtmId, Resources.DtmContainerResources.DTMAppContainer009, ex);
                }
                LogEvent(LogEventTypeEnum.Error, Resources.DtmContainerResources.DTMAppContainer008, ex);
            }

            // Reached only when the exit call succeeded or the exit was forced.
            WaitForEnd(isForced);
        }

        #endregion [ IApplicationWindowController Members ]

        #region [ IDisposable Members ]

        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);

            if (disposing)
            {
                LogEvent(LogEventTypeEnum.Command, Resources.DtmContainerResources.DTMAppContainer005);
            }
        }

        #endregion [ IDisposable Members ]

        #region [ IEnvironmentWindowCallback Members ]

        public override void RequestFocus()
        {
        }

        #endregion [ IEnvironmentWindowCallback Members ]

        #region [ IDisposable Members ]

        /// <summary>
        /// This container holds no window or COM objects of its own, so OnApplicationClosed only
        /// has to signal the wait event.
        /// </summary>
        protected override void ReleaseResources()
        {
        }

        #endregion [ IDisposable Members ]
    }
}
