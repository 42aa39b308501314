/*
 * The topology requests of one DTM are answered against the frame project. Lookups build a job and
 * call Execute on it directly. Supported types and all child changes are instead added to the
 * shared callback queue, which returns an IAsyncResult. The matching End method passes that
 * IAsyncResult to the queue's GetResult and casts what comes back. The queue, the project and the
 * DTM's own system tag are resolved from the IoC container once, in the constructor.
 */
using System;
using Fdt;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt3.Frame.Topology
{
    /// <summary>
    /// The frame's topology service for one FDT 3 DTM: queries run at once on the caller's thread, changes are queued
    /// on the callback queue as jobs of the DTM's container. Every query and change is seen from the DTM's own node.
    /// (Written like the FDT 2 runtime's FrameTopology, with this runtime's jobs.)
    /// </summary>
    internal class FrameTopology : BaseAspectsFdt3, Fdt.Frame.ITopology
    {
        /// <summary>
        /// Shared by the DTM containers of the project. Each End method must be given the
        /// IAsyncResult that its Begin method got from AddJob.
        /// </summary>
        private readonly ICallbackQueue mCallbackQueue;
        private readonly IDtmRuntimeProject mFrameProject;
        /// <summary>
        /// This DTM's own system tag. It is the starting node for parent and sibling lookups, the
        /// parent passed to repositioning, and it is also given to the supported-types job.
        /// </summary>
        private readonly Guid mOwnSystemTag;

        /// <summary>
        /// The queue, the project and the system tag are read here only once, so this instance does
        /// not see later changes to the environment.
        /// </summary>
        public FrameTopology(IBaseAspects aspects)
            : base(aspects)
        {
            IDtmContainerEnvironmentFdt3 environment = IocContainer.Resolve<IDtmContainerEnvironmentFdt3>(true);
            mCallbackQueue = environment.CallbackQueue;
            mFrameProject = environment.FrameProject;
            mOwnSystemTag = IocContainer.Resolve<IDtmContainer>(true).SystemTag;
        }

        public ParentTopologyNodes GetParentNodes()
        {
            // The job returns an object. The "as" cast turns a null result, which the job gives
            // for an unknown node or one without parents, into a null ParentTopologyNodes.
            return new GetParentNodesJob(this, mOwnSystemTag).Execute() as ParentTopologyNodes;
        }

        public ChildTopologyNodes GetChildNodes(ChannelReference channelReference)
        {
            if (channelReference == null)
            {
                throw new ArgumentNullException(nameof(channelReference));
            }

            return new GetChildNodesJob(this, channelReference).Execute() as ChildTopologyNodes;
        }

        public SiblingTopologyNodes GetSiblingNodes(SiblingFilter filter)
        {
            return new GetSiblingNodesJob(this, mOwnSystemTag, filter).Execute() as SiblingTopologyNodes;
        }

        public FdtList<DtmInfo> GetDtmInfoList()
        {
            // A new catalog proxy is fetched for each call, because the job disposes the proxy
            // when it finishes.
            return new GetDtmInfoListJob(this, mFrameProject.GetCatalogProxy()).Execute() as FdtList<DtmInfo>;
        }

        public IAsyncResult BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            if (dtmInfo == null)
            {
                throw new ArgumentNullException(nameof(dtmInfo));
            }

            // The catalog proxy is fetched now, when Begin is called, but the job that uses and
            // disposes it runs later from the queue.
            var job = new GetSupportedTypesJob(this, mOwnSystemTag, mFrameProject.GetCatalogProxy(), dtmInfo);
            return mCallbackQueue.AddJob(job, callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return mCallbackQueue.GetResult(asyncResult) as FdtList<TypeInfo>;
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            // The FDT 3 bus category is first mapped to this runtime's BusProtocol. The result is
            // null, not an empty list, when the catalog has no FDT 3 part or its query returns
            // null.
            return new GetDeviceIdentInfoJob(this, mFrameProject.GetCatalogProxy(), typeId, Fdt3DatatypeHelper.ToBusProtocol(busCategory)).Execute()
                as FdtList<DeviceIdentInfo>;
        }

        public IAsyncResult BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            if (dtmTypeInfo == null)
            {
                throw new ArgumentNullException(nameof(dtmTypeInfo));
            }

            if (destinationChannel == null)
            {
                throw new ArgumentNullException(nameof(destinationChannel));
            }

            // A type the catalog does not know is refused before anything is queued.
            ITypeInfoProvider typeInfoProvider = IocContainer.Resolve<IDtmRuntimeFactoryProjectScopeFdt3>(true).GetTypeInfoProviderFromCatalog(dtmTypeInfo);
            // Checking here means a failure is thrown from BeginAddChild itself, and no
            // IAsyncResult is returned.
            if (typeInfoProvider == null)
            {
                throw new FdtOperationFailedException("The device type is not in the DTM catalog.");
            }

            var job = new AddChildJob(this, typeInfoProvider, destinationChannel, dtmSystemTagOfNewPredecessor);
            return mCallbackQueue.AddJob(job, callback, asyncState);
        }

        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            // This is an unboxing cast, so a null or non-Guid result throws instead of yielding
            // Guid.Empty.
            return (Guid)mCallbackQueue.GetResult(asyncResult);
        }

        public IAsyncResult BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // An empty child tag is reported as ArgumentNullException. An empty predecessor tag is
            // allowed, and the job turns it into a null predecessor.
            if (dtmSystemTagOfChildtoReposition == Guid.Empty)
            {
                throw new ArgumentNullException(nameof(dtmSystemTagOfChildtoReposition));
            }

            // The parent given to the job is always this service's own DTM.
            var job = new RepositionChildJob(this, dtmSystemTagOfChildtoReposition, mOwnSystemTag, dtmSystemTagOfNewPredecessor);
            return mCallbackQueue.AddJob(job, callback, asyncState);
        }

        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            mCallbackQueue.GetResult(asyncResult);
        }

        public IAsyncResult BeginRemoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, AsyncCallback callback, object asyncState)
        {
            return mCallbackQueue.AddJob(new RemoveChildJob(this, dtmSystemTag, sourceChannel), callback, asyncState);
        }

        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            mCallbackQueue.GetResult(asyncResult);
        }

        public IAsyncResult BeginMoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var job = new MoveDtmJob(this, dtmSystemTag, sourceChannel, destinationChannel, dtmSystemTagOfNewPredecessor);
            return mCallbackQueue.AddJob(job, callback, asyncState);
        }

        public void EndMoveChild(IAsyncResult asyncResult)
        {
            mCallbackQueue.GetResult(asyncResult);
        }

        public IAsyncResult BeginGetDtm(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return mCallbackQueue.AddJob(new GetDtmJob(this, dtmSystemTag), callback, asyncState);
        }

        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            return mCallbackQueue.GetResult(asyncResult) as IDtmProxy;
        }
    }
}
