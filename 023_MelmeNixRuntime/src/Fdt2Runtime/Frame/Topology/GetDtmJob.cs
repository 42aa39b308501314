/*
 * Builds a proxy for the DTM with a requested system tag; FrameTopology.BeginGetDtm queues this
 * job and EndGetDtm reads the proxy back. ExecuteImpl finds the DTM list entry and chooses a path
 * by its supported FDT version. An FDT 2.x DTM gets a FrameDtmProxy around its loaded container.
 * Any other DTM gets an FDT 2 frame proxy, created by the interop manager over the loaded FDT 1
 * container. An exception in ExecuteImpl is stored rather than thrown, and GetResultImpl raises it
 * wrapped in FdtOperationFailedException, so the failure reaches whoever fetches the result.
 */
using System;
using System.Globalization;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using Fdt.Communication;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Fdt1Runtime.Project;
using MelmeNix.Runtime.Fdt2Runtime.Frame.Proxies;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using Fdt;
using Fdt.Frame;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Resources;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents a job to get a proxy of a DTM.
    /// </summary>
    internal class GetDtmJob : AsynchronousDtmJob
    {
        #region Fields

        private readonly Guid _requestedSystemTag;

        /// <summary>
        /// Holds a failure from ExecuteImpl until GetResultImpl reads it. CleanupImpl clears it.
        /// </summary>
        private Exception _exceptionInWorkerThread;

        /// <summary>
        /// Set by one of the two creation methods. It stays null when ExecuteImpl fails before a
        /// proxy is created.
        /// </summary>
        private IDtmProxy _result;

        #endregion

        #region Con- / Destructor

        /// <summary>
        /// Initializes a new instance of the <see cref="GetDtmJob"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        /// <param name="requestedSystemTag">The requested system tag.</param>
        public GetDtmJob(BaseAspects baseAspects, Guid requestedSystemTag)
            : base(baseAspects)
        {
            _requestedSystemTag = requestedSystemTag;
        }

        #endregion

        #region Overrides

        /// <summary>
        /// <see cref="AsynchronousDtmJob.ExecuteImpl"/>
        /// </summary>
        protected override void ExecuteImpl()
        {
            try
            {
                string requestedTag = GuidConverter.GuidToString(_requestedSystemTag);
                // The entry is looked up by the tag's string form. Any exception here, or in the
                // creation methods, is caught below and stored.
                IDTMListItem selectedDtmItem = FrameProject.DTMs[requestedTag];

                if (selectedDtmItem.DTMTypeInfo.SupportedFDTVersion.IsFdt2X)
                {
                    CreateFrameProxyForFdt2Dtm(_requestedSystemTag);
                }
                else
                {
                    CreateFrameProxyForFdt1Dtm(_requestedSystemTag);
                }
            }
            catch (Exception e)
            {
                _exceptionInWorkerThread = e;
            }
        }

        /// <summary>
        /// Creates the frame proxy for FDT1.2 DTM.
        /// </summary>
        /// <param name="systemTag">The SystemTag of the new Instance.</param>
        private void CreateFrameProxyForFdt1Dtm(Guid systemTag)
        {
            string systemTagAsString = GuidConverter.GuidToString(systemTag);
            string gatewayId = null;

            DtmTopology topology = (DtmTopology)FrameProject.Topology;
            // Returns the channel id the DTM sits on and fills gatewayId by reference. A null or
            // empty id means the parent could not be evaluated, and the job fails with an
            // FdtInteropException.
            string commChannelId = topology.GetParentCommChannelId(systemTagAsString, ref gatewayId);
            if (string.IsNullOrEmpty(commChannelId))
            {
                string message = string.Format(
                    CultureInfo.InvariantCulture, RuntimeFrameResources.FdtInteropExceptionParentNodeCouldNotBeEvaluated, systemTagAsString);
                throw new FdtInteropException(null, message);
            }

            // Takes the protocols of the parent channel. Only their protocol ids are handed to the
            // interop manager as the selectable protocols.
            BusCategory[] busCategories = topology.GetParentChannelProtocols(systemTagAsString, null);
            if (busCategories == null)
            {
                throw new FdtInteropException(null, RuntimeFrameResources.FdtInteropExceptionSupportedProtocolCouldNotBeEvaluated);
            }

            IFdtInteropManager fdtInteropManager = IocContainer.Resolve<IFdtInteropManager>();

            // This is a deferred LINQ query, so it is evaluated only when it is enumerated.
            var selectableProtocols = from it in busCategories select it.ProtocolId;

            // The holder keeps the FDT 1 container loaded while the proxy is created. The using
            // block disposes it right afterwards, even when creation throws.
            using (DtmContainerHolder holder = FrameProject.DtmContainerManager.Fdt1.LoadDtm(systemTagAsString))
            {
                _result = fdtInteropManager.CreateFdt2FrameProxy((Fdt1DtmContainer)holder.DtmContainer, selectableProtocols);
            }
        }

        /// <summary>
        /// Creates the frame proxy for FDT2 DTM.
        /// </summary>
        /// <param name="systemTag">The SystemTag of the Instance.</param>
        private void CreateFrameProxyForFdt2Dtm(Guid systemTag)
        {
            // The lambda stores the new proxy in _result as a side effect and also returns it.
            // LoadDtmAndExecute supplies the container it is given.
            Func<Fdt2DtmContainer, IDtmProxy> creationFunction =
                container => _result = new FrameDtmProxy(container, OwnerDtmSystemTag);

            FrameProject.DtmContainerManager.Fdt2.LoadDtmAndExecute(systemTag, creationFunction);
        }

        /// <summary>
        /// <see cref="AsynchronousDtmJob.GetResultImpl"/>
        /// </summary>
        protected override object GetResultImpl()
        {
            // A stored failure is thrown as FdtOperationFailedException, with the original
            // exception as the inner exception.
            if (_exceptionInWorkerThread != null)
            {
                throw new FdtOperationFailedException(
                    RuntimeFrameResources.FdtOperationFailedExceptionDtmWithRequestedSystemTagNotFound,
                    _exceptionInWorkerThread);
            }
            return _result;
        }

        /// <summary>
        /// <see cref="SynchronousCallbackJob.CleanupImpl"/>
        /// </summary>
        protected override void CleanupImpl()
        {
            base.CleanupImpl();

            _result = null;
            _exceptionInWorkerThread = null;
        }

        #endregion
    }
}
