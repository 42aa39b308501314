using System;

using MelmeNix.Runtime.Resources;
using MelmeNix.DtmRuntime.Fdt1.Resources;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities;
using Interop.NativeUtilities;
using MelmeNix.Runtime.ActiveX;
using MelmeNix.Runtime.ComponentImplementation.Utilities;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts
{
    /// <summary>
    /// ActiveX host that forwards requests to an IEnvironmentWindow.
    /// </summary>
    internal class ActiveXHost : BaseAspects, IActiveXHost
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

        #endregion

        /// <summary>
        /// Initializes the ActiveX host, with the environment. The given environment is used to create 
        /// the ActiveX control.
        /// </summary>
        /// <param name="environmentWindow">The environment to use.</param>
        public ActiveXHost(BaseAspects baseAspects, string dtmId, IEnvironmentWindow environmentWindow)
            : base(baseAspects)
        {
            _dtmId = dtmId;
            _environmentWindow = environmentWindow;
        }

        #region IActiveXHost Members

        /// <summary>
        /// Returns the raw COM object, unwrapping a COMInterfaceMarshal so callers never see the
        /// wrapper. Any failure releases the object and throws; the caller owns the returned
        /// reference.
        /// </summary>
        public object LoadActiveXControl(string progId, bool sizable)
        {
            object ocx = null;

            try
            {
                try
                {
                    // Failures from the environment are wrapped in a DTMException carrying the DTM
                    // id; the outer catch wraps that again through GetCausalException.
                    ocx = ((IEnvironmentDtmUiHostFdt1ProgId)_environmentWindow).AddActiveXControl(progId);
                    if (ocx is COMInterfaceMarshal)
                        ocx = ((COMInterfaceMarshal)ocx).COMObjectRef;
                }
                catch (Exception xcptn)
                {
                    string errormessage = DtmContainerResources.DTMActiveXContainer005 + " " + progId;
                    throw new DTMException(this, _dtmId, errormessage, xcptn);
                }

                // A null result is treated as a failure, so callers never receive null.
                if (ocx == null)
                {
                    string errormessage = DtmContainerResources.DTMActiveXContainer004 + " " + progId;
                    throw new RuntimeFrameException(this, errormessage);
                }
            }
            catch (Exception xcptn)
            {
                // Only a non-null object reaches here when the failure happened after creation;
                // releasing it keeps the COM reference from leaking.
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
        /// Nothing to release: the control is owned by the environment window, and this host keeps
        /// no reference to it.
        /// </summary>
        public void Dispose() { }

        #endregion
    }
}
