using System;
using MelmeNix.Runtime.Callbacks;
using Interop.NativeUtilities;
using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts
{
    /// <summary>
    /// Creates an IActiveXHost to use for DTM ActiveX control creation.
    /// </summary>
    internal class ActiveXHostFactory : BaseAspects
    {
        internal ActiveXHostFactory(BaseAspects baseAspects)
            : base(baseAspects)
        {
        }

        /// <summary>
        /// Creates an IActiveXHost, according to the given parameters.
        /// Prefers a remote controller, then a host that supports .Net ActiveX natively,
        /// and eventually a host that works only with win32 or none-.NET ActiveX controls.
        /// </summary>
        /// <param name="environmentWindow">The environment window to use to create the ActiveX.</param>
        /// <param name="surrogateController">The controller of FDT1 Surrogate process to create the out-of-process DTM instance.</param>
        /// <returns>The created host.</returns>
        internal IActiveXHost CreateActiveXHost(string dtmId, IEnvironmentWindow environmentWindow, IFdt1SurrogateController surrogateController)
        {
            // A null id gets ArgumentNullException and an empty id gets ArgumentException, so
            // callers can tell the two apart.
            if (string.IsNullOrEmpty(dtmId))
            {
                if (dtmId == null)
                    throw new ArgumentNullException("dtmId");

                throw new ArgumentException("The DTM ID should not be empty.", "dtmId");
            }

            if (environmentWindow == null)
                throw new ArgumentNullException("environmentWindow");

            // A surrogate controller always takes precedence, even when the environment window
            // also supports IEnvironmentWindowEx.
            if (surrogateController != null) // default option is a remote DTM in FDT140 runtime.
            {
                return new ActiveXHostRemote(this, dtmId, environmentWindow, surrogateController);
            }

            // Without a surrogate, IEnvironmentDtmUiHostFdt1UserControl enables the UserControl-based host; plain
            // IEnvironmentWindow falls back to direct creation.
            var environmentWindowEx = environmentWindow as IEnvironmentDtmUiHostFdt1UserControl;
            if (environmentWindowEx != null)
                return new ActiveXHostUserControl(this, dtmId, environmentWindowEx);

            return new ActiveXHost(this, dtmId, environmentWindow);
        }
    }
}
