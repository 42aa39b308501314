/*
 * Resolves the FDT3 proxy for one DTM, chosen by system tag, as an asynchronous job. ExecuteImpl
 * loads the DTM, asks the interop manager for its proxy, and stores either the proxy or the caught
 * exception. GetResultImpl then returns the proxy or rethrows the failure as an
 * FdtOperationFailedException. CleanupImpl clears both fields, so a result read after cleanup is
 * null.
 */
using System;

using ElveLin.DtmInterop.Interfaces;

using Fdt;
using Fdt.Frame;

using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Fdt3.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    ///     Class represents the job for <see cref="FdtFrameBase.GetDtm" /> method.
    /// </summary>
    internal class GetDtmJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid _dtmSystemTag;

        private Exception _exception;

        private IDtmProxy _result;

        #endregion

        public GetDtmJob(IBaseAspects baseAspects, Guid dtmSystemTag)
            : base(baseAspects)
        {
            _dtmSystemTag = dtmSystemTag;
        }

        protected override void ExecuteImpl()
        {
            try
            {
                // The using block disposes the loaded object once GetFdt3Dtm returns or throws.
                using (var dtmManaged = FrameProject.DtmContainerManager.LoadDtm(_dtmSystemTag))
                {
                    _result = IocContainer.Resolve<IDtmInteropManagerFdt3>(true).GetFdt3Dtm(dtmManaged.DtmContainer,
                        OwnerDtmSystemTag);
                }
            }
            catch (Exception fdtOperationFailed)
            {
                // Every failure is stored here instead of thrown, and is reported later under the
                // requested-system-tag-not-found resource text.
                _exception = fdtOperationFailed;
            }
        }

        protected override object GetResultImpl()
        {
            if (_exception != null)
            {
                throw new FdtOperationFailedException(
                    DtmRuntimeFdt3Resources.FdtOperationFailedExceptionDtmWithRequestedSystemTagNotFound, _exception);
            }

            return _result;
        }

        protected override void CleanupImpl()
        {
            base.CleanupImpl();

            _result = null;
            _exception = null;
        }
    }
}
