/*
 * Creates a DTM's user interface inside the FDT1 surrogate process and embeds its window in the
 * frame's environment window. LoadActiveXControl asks the surrogate controller for a UI host and
 * reads its ActiveX control object. It then passes the host's window handle either straight to the
 * environment or wrapped in a WPF HostWindow. The UI host is kept in _fdtUiHost until Dispose
 * releases it. Inside this file, IEnvironmentWindow2 is an alias for IEnvironmentDtmUiHostAsync.
 */
using System;
using System.Windows.Interop;
using MelmeNix.Runtime.Resources;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Callbacks;
using Interop.NativeUtilities;
using MelmeNix.Runtime.Utilities;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.DtmRuntime.Fdt2.ClrExtensionManager.Internal;
using IEnvironmentWindow2 = MelmeNix.Runtime.Callbacks.IEnvironmentDtmUiHostAsync;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts
{
    /// <summary>
    /// ActiveX host that forwards requests to an IEnvironmentWindow.
    /// </summary>
    internal class ActiveXHostRemote : BaseAspects, IActiveXHost
    {
        #region Private variables

        /// <summary>
        /// Id of the DTM related to this class.
        /// </summary>
        private readonly string _dtmId;

        /// <summary>
        /// Host object to use for creation of the ActiveX.
        /// </summary>
        private readonly IEnvironmentWindow _environmentWindow;

        /// <summary>
        /// Controller of FDT1 Surrogate process to create the out-of-process DTM instance.
        /// </summary>
        private readonly IFdt1SurrogateController _surrogateController;

        /// <summary>
        /// Host object to use for creation of the ActiveX.
        /// </summary>
        private IFdtUiHost _fdtUiHost;

        #endregion

        /// <summary>
        /// Initializes the ActiveX host, with the environment. The given environment is used to create 
        /// the ActiveX control.
        /// </summary>
        /// <param name="environmentWindow">The environment to use.</param>
        public ActiveXHostRemote(BaseAspects baseAspects, string dtmId, IEnvironmentWindow environmentWindow, IFdt1SurrogateController surrogateController)
            : base(baseAspects)
        {
            // Both arguments are checked here even though ActiveXHostFactory only builds this host
            // when a surrogate controller is given.
            if (environmentWindow == null)
                throw new ArgumentNullException("environmentWindow");

            if (surrogateController == null)
                throw new ArgumentNullException("surrogateController");

            _dtmId = dtmId;
            _environmentWindow = environmentWindow;
            _surrogateController = surrogateController;
        }

        #region IActiveXHost Members

        public object LoadActiveXControl(string progId, bool sizable)
        {
            try
            {
                // If this call fails, no new UI host has been obtained, so the exception is only
                // wrapped in a DTMException that carries the DTM id.
                _fdtUiHost = _surrogateController.CreateDtmUiInstance(progId);
            }
            catch (Exception xcptn)
            {
                string errormessage = DtmContainerResources.DTMActiveXContainer005 + " " + progId;
                throw new DTMException(this, _dtmId, errormessage, xcptn);
            }

            object ocx = null;

            try
            {
                // The control is read before the window is embedded, so the catch block below can
                // release it if embedding fails.
                ocx = _fdtUiHost.FdtActiveXControl;

                if (_environmentWindow is IEnvironmentWindow2)
                {
                    var environmentWindow2 = (IEnvironmentWindow2)_environmentWindow;
                    // The surrogate reports its host window handle as a number, which is turned
                    // into an IntPtr for the environment.
                    environmentWindow2.AddHwnd(new IntPtr(_fdtUiHost.HostHwnd));
                }
                else
                {
                    // For other environments, the window from the other process is wrapped as a
                    // WPF element, and focus handling is added so focus can cross the process
                    // boundary.
                    var hostWindow = new HostWindow(new IntPtr(_fdtUiHost.HostHwnd));
                    _environmentWindow.AddWPFControl(hostWindow);
                    CrossProcessWindowFocusHandler.HandleFocus(hostWindow);
                }

                // This check runs after embedding, so a missing control is only found once the
                // window has already been added.
                if (ocx == null)
                {
                    string errormessage = DtmContainerResources.DTMActiveXContainer004 + " " + progId;
                    throw new RuntimeFrameException(this, errormessage);
                }
            }
            catch (Exception xcptn)
            {
                if (_fdtUiHost != null)
                {
                    ComObjectHelper.ReleaseComObject(_fdtUiHost);
                    // The field is cleared so that Dispose does not release the same UI host a
                    // second time.
                    _fdtUiHost = null;
                }

                if (ocx != null)
                {
                    ComObjectHelper.ReleaseComObject(ocx);
                }

                string errormessage = DtmContainerResources.DTMActiveXContainer005 + " " + progId;
                throw RuntimeFrameException.GetCausalException(this, errormessage, xcptn);
            }

            return ocx;
        }

        #endregion

        #region IDisposable Members

        /// <summary>
        /// This releases only the UI host; it does nothing if loading failed or never ran.
        /// </summary>
        public void Dispose()
        {
            if (_fdtUiHost != null)
            {
                ComObjectHelper.ReleaseComObject(_fdtUiHost);
                _fdtUiHost = null;
            }
        }

        #endregion
    }
}
