namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts
{
    using Runtime.ActiveX;
    using System;
    using System.Globalization;
    using System.Windows.Forms;
    using Runtime;
    using Runtime.Callbacks;
    using Runtime.Exceptions;
    using Runtime.Utilities;

    /// <summary>
    /// Represents a UserControl-based ActiveX Control host.
    /// </summary>
    /// <remarks>
    /// <para>
    /// Does not cleanup the control, must be done by the calling party with the Dispose() method.
    /// </para>
    /// <para>
    /// Attention: Type has to implement the IDisposable interface because we use it within a using-block.
    /// </para>
    /// </remarks>
    internal class ActiveXHostUserControl : BaseAspectsFdt1, IDisposable, IActiveXHost
    {
        private readonly string callKeyBase;
        private readonly IEnvironmentDtmUiHostFdt1UserControl environmentDtmUiHost;
        private readonly bool isWaitCursorNeeded;
        private UserControlActiveX hostUserControl;

        public ActiveXHostUserControl(IBaseAspects baseAspects, string callKeyBase, IEnvironmentDtmUiHostFdt1UserControl environmentDtmUiHost)
            : base(baseAspects)
        {
            this.callKeyBase = callKeyBase;
            this.environmentDtmUiHost = environmentDtmUiHost;
            // Read once per host, so a changed setting only applies to hosts created afterwards.
            isWaitCursorNeeded = IsWaitCursorNeeded();
        }

        public object LoadActiveXControl(string activeXProgID, bool invokeInitialization)
        {
            object ocxObject = null;
            try
            {
                try
                {
                    hostUserControl = new UserControlActiveX(activeXProgID, invokeInitialization, isWaitCursorNeeded);
                }
                catch (NullReferenceException ex) // Happens when the initialization failed
                {
                    var errorMsg = string.Format(CultureInfo.InvariantCulture, Resources.DtmContainerResources.NullReferenceExceptionCreateUserControlActiveX, activeXProgID);
                    LogEvent(LogEventTypeEnum.Error, errorMsg);
                    throw new DTMException(this, callKeyBase, errorMsg, ex);
                }
                // Async UI hosts take only the window handle, while other hosts take the control
                // itself; a host receives exactly one of the two.
                if (environmentDtmUiHost is IEnvironmentDtmUiHostAsync)
                {
                    (environmentDtmUiHost as IEnvironmentDtmUiHostAsync)?.AddHwnd(hostUserControl.Handle);
                }
                else
                {
                    environmentDtmUiHost.AddControl(hostUserControl);
                }                
                // Get the OCX part for data exchange
                ocxObject = hostUserControl.GetOcx();

                // A null OCX counts as a failure and goes through the same cleanup as an
                // exception, so the caller never gets a half-loaded host.
                if (ocxObject != null) return ocxObject;

                var errorMessage = $"{Resources.DtmContainerResources.DTMActiveXContainer004} ('{activeXProgID}";
                throw new RuntimeFrameException(this, errorMessage);
            }
            catch (Exception ex)
            {
                // Failure means cleanup
                if (hostUserControl != null)
                {
                    hostUserControl.Dispose();
                    // Cleared so a later Dispose call does not touch the control that failed to
                    // load.
                    hostUserControl = null;
                }
                if (ocxObject != null)
                {
                    // Releases only an object that GetOcx already returned; when creation or
                    // attaching fails, ocxObject is still null and only the host control is
                    // disposed.
                    ComObjectHelper.ReleaseComObject(ocxObject);
                }

                var errorMessage = $"{Resources.DtmContainerResources.DTMActiveXContainer005} ('{activeXProgID}";
                // Every failure, including the DTMException thrown above, is wrapped once more
                // with the generic load error as its cause.
                throw RuntimeFrameException.GetCausalException(this, errorMessage, ex);
            }
        }

        public void Dispose()
        {
            // Also skips a control that was already disposed elsewhere, so calling Dispose twice
            // is harmless.
            if (hostUserControl != null && !hostUserControl.IsDisposed)
            {
                hostUserControl.Dispose();
            }
            hostUserControl = null;
        }

        /// <summary>
        /// Use the wait cursor?
        /// </summary>
        private bool IsWaitCursorNeeded()
        {
            string waitCursorSetting = null;
            try
            {
                waitCursorSetting = Settings.GetSetting(ApplicationSettings.SettingKey_ActiveXShowWaitCursor, null);
            }
            catch (RuntimeFrameException)
            {
                // Do not bother, no setting is no failure, just use the default
            }
            bool isWaitCursorNeeded;
            // A missing, unreadable or non-boolean setting falls back to true; only a parsable
            // "false" turns the wait cursor off.
            if (!bool.TryParse(waitCursorSetting, out isWaitCursorNeeded))
            {
                isWaitCursorNeeded = true;   // Default value if the setting is unknown
            }
            return isWaitCursorNeeded;
        }
    }
}
