using System;
using System.Linq;

#region References

using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Utilities;
using Interop.NativeUtilities;
using MelmeNix.Runtime.ActiveX;
using System.Globalization;
#endregion

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts
{
    /// <summary>
    /// ActiveX host that forwards requests to an IEnvironmentWindowEx.
    /// </summary>
    /// <remarks>
    /// This class automatically enables .NET ActiveX support unless the respective configuration setting disables it.
    /// </remarks>
    internal class ActiveXHostEx : BaseAspects, IActiveXHost
    {
        #region Private variables

        /// <summary>
        /// Id of the DTM related to this class.
        /// </summary>
        private readonly string _dtmId;

        /// <summary>
        /// Host object to use for creation of the ActiveX.
        /// </summary>
        private readonly IEnvironmentWindowEx _environmentWindowEx;

        /// <summary>
        /// True if the environment supports native hosting of .Net ActiveX.
        /// </summary>
        private readonly bool _supportDotNetActiveXNatively = false;

        #endregion

        /// <summary>
        /// Initializes the ActiveX host, with the environment. The given environment is used to create 
        /// the ActiveX control.
        /// </summary>
        /// <param name="environmentWindowEx">The environment to use.</param>
        public ActiveXHostEx(BaseAspects baseAspects, string dtmId, IEnvironmentWindowEx environmentWindowEx)
            : base(baseAspects)
        {
            _dtmId = dtmId;
            _environmentWindowEx = environmentWindowEx;
            // Read once at construction, so changing the setting affects only hosts created
            // afterwards.
            _supportDotNetActiveXNatively = SupportNotNetActiveXNatively();
        }

        #region IActiveXHost Members
        /// <summary>
        /// Holds the last created wrapper control; a second LoadActiveXControl call replaces it
        /// without disposing the previous one.
        /// </summary>
        UserControlActiveX _hostControl = null;
        public object LoadActiveXControl(string progId, bool sizable)
        {
            object ocx = null;

            try
            {
                try
                {
                    // Only NullReferenceException is logged and wrapped here; any other exception
                    // goes straight to the outer catch.
                    _hostControl = new UserControlActiveX(progId, sizable, _supportDotNetActiveXNatively);
                }
                catch (NullReferenceException xcptn)
                {
                    string errormessage = String.Format(CultureInfo.InvariantCulture, DTMContainerResources.NullReferenceExceptionCreateUserControlActiveX, progId);
                    LogEvent(LogEventTypeEnum.error, errormessage);
                    throw new DTMException(this, _dtmId, errormessage, xcptn);
                }

                // IEnvironmentWindow2 takes a raw window handle; reading Handle forces creation of
                // the control's native window. Other environments receive the WinForms control
                // itself.
                if (_environmentWindowEx is IEnvironmentWindow2)
                    ((IEnvironmentWindow2)_environmentWindowEx).AddHwnd(_hostControl.Handle);
                else
                    _environmentWindowEx.AddControl(_hostControl);

                //Get OCX from UserControl.
                ocx = _hostControl.GetOcx();

                if (ocx == null)
                {
                    string errormessage = DTMContainerResources.DTMActiveXContainer004 + " " + progId;
                    throw new RuntimeFrameException(this, errormessage);
                }
            }
            catch (Exception xcptn)
            {
                // Disposing the wrapper and clearing the field keeps Dispose from touching a
                // half-built control after a failure.
                if (_hostControl != null)
                {
                    _hostControl.Dispose();
                    _hostControl = null;
                }

                // The object is released only when it was obtained before the failure; in the
                // null-result case nothing is released.
                if (ocx != null)
                {
                    ComObjectHelper.ReleaseComObject(ocx);
                }

                string errormessage = DTMContainerResources.DTMActiveXContainer005 + " " + progId;
                throw RuntimeFrameException.GetCausalException(this, errormessage, xcptn);
            }

            return ocx;
        }

        #endregion

        #region IDisposable Members

        public void Dispose()
        {
            // Guarded against double disposal because the control may already be disposed through
            // its parent window.
            if (_hostControl != null && !_hostControl.IsDisposed)
                _hostControl.Dispose();
            _hostControl = null;
        }

        #endregion

        /// <summary>
        /// Checks whether native support for .NET ActiveX is enabled in property file and Environment is supported.
        /// </summary>
        /// <returns>True if native support is enabled, false otherwise.</returns>
        private bool SupportNotNetActiveXNatively()
        {
            string sDotNetActiveX = null;

            try
            {
                // A missing setting is reported as RuntimeFrameException and falls back to the
                // default below.
                sDotNetActiveX = Settings.GetSetting("configuration/appSettings/settings/add[@key = \"DotNetActiveX\"]", (string)null);
            }
            catch (RuntimeFrameException) { /*Ignore if the setting does not exist yet, will use default value.*/}

            bool bSupport;
            // Null, empty or unparsable values all give true, so native .NET ActiveX support is on
            // unless the setting parses as "false".
            if (!(bool.TryParse(sDotNetActiveX, out bSupport)))
                bSupport = true;

            return bSupport;
        }
    }
}
