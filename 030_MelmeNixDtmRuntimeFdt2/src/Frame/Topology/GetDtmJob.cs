/*
 * Asynchronous job that loads a DTM by node id and obtains its FDT 2 proxy from the interop
 * manager. Any exception during loading is kept rather than thrown, and is raised as
 * FdtOperationFailedException when the result is fetched. Cleanup clears the proxy and the stored
 * exception.
 */
using System;
using Fdt;
using Fdt.Communication;
using Fdt.Frame;
using JetBrains.Annotations;
using MelmeNix.DtmInterop;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class GetDtmJob : AsynchronousDtmJob
    {
        private readonly Guid gatewayNodeId;
        private Exception exception;
        private IDtmProxy dtmProxy;

        public GetDtmJob(IBaseAspects aspects, Guid gsdId) 
            : base(aspects)
        {
            this.gatewayNodeId = gsdId;
        }

        protected override void ExecuteImpl()
        {
            try
            {
                IDtmInteropManagerFdt2 dtmInterop = IocContainer.Resolve<IDtmInteropManagerFdt2>();
                // The container holder is disposed as soon as the proxy has been obtained, so the
                // proxy must not depend on the holder staying open.
                using (DtmContainerHolder holder = FrameProject.DtmContainerManager.LoadDtm(gatewayNodeId))
                {
                    dtmProxy = dtmInterop.GetFdt2Dtm(holder.DtmContainer, OwnerDtmSystemTag);
                }
            }
            catch (Exception exception)
            {
                this.exception = exception;
            }
        }

        protected override object GetResultImpl()
        {
            if (exception != null)
            {
                // The original exception is kept as inner exception, while the message always
                // refers to a DTM with the requested system tag not being found.
                throw new FdtOperationFailedException(DtmRuntimeFdt2Resources.FdtOperationFailedExceptionDtmWithRequestedSystemTagNotFound, exception);
            }

            return dtmProxy;
        }

        protected override void CleanupImpl()
        {
            base.CleanupImpl();

            dtmProxy = null;
            exception = null;
        }
    }
}
