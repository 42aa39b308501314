/*
 * Implements the frame-side ITopology interface by wrapping every request in a job object. Queries
 * for parent, child and sibling nodes, the DTM info list and device ident info build a job and run
 * it at once with Execute, then cast its object result with "as". The Begin/End pairs validate
 * their arguments, hand the job to the shared callback queue with AddJob, and later fetch its
 * result from the same queue with GetResult. All collaborators (queue, frame project, runtime
 * system tag) are resolved once in the constructor. Each catalog-based job gets a freshly obtained
 * catalog proxy.
 */
using System;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using JetBrains.Annotations;
using MelmeNix.DtmInterop;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt2;
using ITopology = Fdt.Frame.ITopology;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Topology
{
    [PublicAPI]
    internal class FrameTopology : BaseAspectsFdt2, ITopology
    {
        /// <summary>
        /// Shared queue for asynchronous jobs; an IAsyncResult returned by AddJob in a Begin method
        /// must be passed back to GetResult in the matching End method.
        /// </summary>
        private readonly ICallbackQueue callbackQueue;
        private readonly IDtmRuntimeProject frameProject;
        /// <summary>
        /// System tag of this runtime's DTM container; it is the node whose parents and siblings
        /// are queried and the host tag handed to reposition jobs.
        /// </summary>
        private readonly Guid runtimeTag;

        /// <summary>
        /// Both IDtmContainerEnvironmentFdt2 and IDtmContainer must be resolvable from the IoC
        /// container when the object is built, because all fields are read here.
        /// </summary>
        public FrameTopology(IBaseAspects aspects)
            : base(aspects)
        {
            IDtmContainerEnvironmentFdt2 environmentFdt2 = IocContainer.Resolve<IDtmContainerEnvironmentFdt2>();
            callbackQueue = environmentFdt2.CallbackQueue;
            frameProject = environmentFdt2.FrameProject;
            runtimeTag = IocContainer.Resolve<IDtmContainer>().SystemTag;
        }

        /// <summary>
        /// A null result means the runtime's own node was not found in the topology or has no
        /// parents, since GetParentNodesJob returns null in those cases.
        /// </summary>
        public ParentTopologyNodes GetParentNodes()
        {
            GetParentNodesJob job = new GetParentNodesJob(this, runtimeTag);
            return job.Execute() as ParentTopologyNodes;
        }

        public ChildTopologyNodes GetChildNodes(ChannelReference channel)
        {
            GetChildNodesJob job = new GetChildNodesJob(this, channel);
            return job.Execute() as ChildTopologyNodes;
        }

        public SiblingTopologyNodes GetSiblingNodes(SiblingFilter filter)
        {
            GetSiblingNodesJob job = new GetSiblingNodesJob(this, runtimeTag, filter);
            return job.Execute() as SiblingTopologyNodes;
        }

        /// <summary>
        /// Each call obtains a new catalog proxy; the job disposes it in its Cleanup, so the proxy
        /// is not shared between calls.
        /// </summary>
        public FdtList<DtmInfo> GetDtmInfoList()
        {
            GetDtmInfoListJob job = new GetDtmInfoListJob(this, frameProject.GetCatalogProxy());
            return job.Execute() as FdtList<DtmInfo>;
        }

        /// <summary>
        /// The null check runs before anything is queued, so a missing dtmInfo fails at the Begin
        /// call rather than later at EndGetSupportedTypes.
        /// </summary>
        public IAsyncResult BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progressCallback,
                                                   AsyncCallback callback, object asyncState)
        {
            if (dtmInfo == null)
            {
                throw new ArgumentNullException(nameof(dtmInfo));
            }

            GetSupportedTypesJob job = new GetSupportedTypesJob(this, runtimeTag, frameProject.GetCatalogProxy(), dtmInfo);
            return callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// The "as" cast yields null if the queued job produced anything other than an
        /// FdtList&lt;TypeInfo&gt;.
        /// </summary>
        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return callbackQueue.GetResult(asyncResult) as FdtList<TypeInfo>;
        }

        /// <summary>
        /// The FDT 2 BusCategory is converted to a BusProtocol because the catalog query is keyed
        /// by protocol.
        /// </summary>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid gdid, BusCategory busCategory)
        {
            GetDeviceIdentInfoJob job = new GetDeviceIdentInfoJob(this, frameProject.GetCatalogProxy(), gdid, Fdt2DatatypeHelper.ToBusProtocol(busCategory));
            return job.Execute() as FdtList<DeviceIdentInfo>;
        }

        public IAsyncResult BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference channel, Guid configNodeId,
                                          AsyncCallback callback, object asyncState)
        {
            if (dtmTypeInfo == null)
            {
                throw new ArgumentNullException(nameof(dtmTypeInfo));
            }

            if (channel == null)
            {
                throw new ArgumentNullException(nameof(channel));
            }

            // The type must be found in the catalog before a job is queued; otherwise an
            // ArgumentException is raised at once and no AddChildJob is created.
            ITypeInfoProvider typeInfoProvider = IocContainer.Resolve<IDtmRuntimeFactoryProjectScopeFdt2>()
                                                               .GetTypeInfoProviderFromCatalog(dtmTypeInfo);
            if (typeInfoProvider == null)
            {
                throw new ArgumentException(Resources.DtmRuntimeFdt2Resources.FdtOperationFailedExceptionTypeNotInCatalog,
                                            nameof(dtmTypeInfo));
            }

            AddChildJob job = new AddChildJob(this, typeInfoProvider, channel, configNodeId);
            return callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// The result is unboxed, not cast with "as", so the job's result must be a Guid; anything
        /// else throws here.
        /// </summary>
        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            return (Guid) callbackQueue.GetResult(asyncResult);
        }

        /// <summary>
        /// An empty configuration node id is rejected with ArgumentNullException; the host passed
        /// to the job is always this runtime's own system tag.
        /// </summary>
        public IAsyncResult BeginRepositionChild(Guid configNodeId, Guid oldPosition, AsyncCallback callback, object asyncState)
        {
            if (configNodeId == Guid.Empty)
            {
                throw new ArgumentNullException(nameof(configNodeId));
            }

            RepositionChildJob job = new RepositionChildJob(this, configNodeId, runtimeTag, oldPosition);
            return callbackQueue.AddJob(job, callback, asyncState);
        }

        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            callbackQueue.GetResult(asyncResult);
        }

        /// <summary>
        /// No arguments are checked here; RemoveChildJob itself refuses to remove a node that still
        /// has children.
        /// </summary>
        public IAsyncResult BeginRemoveChild(Guid childNodeId, ChannelReference parent, AsyncCallback callback, object asyncState)
        {
            RemoveChildJob job = new RemoveChildJob(this, childNodeId, parent);
            return callbackQueue.AddJob(job, callback, asyncState);
        }

        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            callbackQueue.GetResult(asyncResult);
        }

        public IAsyncResult BeginMoveChild(Guid nodeId, ChannelReference sourceHost, ChannelReference targetHost, Guid oldPosition, AsyncCallback callback, object asyncState)
        {
            MoveDtmJob job = new MoveDtmJob(this, nodeId, sourceHost, targetHost, oldPosition);
            return callbackQueue.AddJob(job, callback, asyncState);
        }

        public void EndMoveChild(IAsyncResult asyncResult)
        {
            callbackQueue.GetResult(asyncResult);
        }

        /// <summary>
        /// A failure while loading the DTM is stored by GetDtmJob and only reported when the result
        /// is fetched through EndGetDtm.
        /// </summary>
        public IAsyncResult BeginGetDtm(Guid gatewayNodeId, AsyncCallback callback, object asyncState)
        {
            GetDtmJob job = new GetDtmJob(this, gatewayNodeId);
            return callbackQueue.AddJob(job, callback, asyncState);
        }

        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            return callbackQueue.GetResult(asyncResult) as IDtmProxy;
        }
    }
}
