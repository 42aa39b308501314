using System;
using MelmeNix.Runtime.ComponentImplementation.IO;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.FdtInterop;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt;
using Fdt.Frame;


namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Topology
{
    /// <summary>
    /// Represents the FDT topology implementation.
    /// </summary>
    internal class FrameTopology : BaseAspects, ITopology
    {
        #region Fields

        /// <summary>
        /// All Begin/End pairs go through this queue. The Get* methods run their jobs synchronously
        /// through Execute.
        /// </summary>
        private readonly ICallbackQueue _callbackQueue;
        private readonly FrameProject _frameProject;
        private readonly Guid _callerSystemTag;

        #endregion

        #region Con- / Destructor.

        /// <summary>
        /// Initializes a new instance of the <see cref="FrameTopology"/> class.
        /// </summary>
        /// <param name="baseAspects">The base aspects.</param>
        public FrameTopology(BaseAspects baseAspects)
            : base(baseAspects)
        {
            var ownerDtmContainer = IocContainer.Resolve<IFdt2DtmContainerEnvironment>();

            _callbackQueue = ownerDtmContainer.CallbackQueue;
            _frameProject = ownerDtmContainer.FrameProject;
            // The tag of the DTM that owns this topology facade. Parent and sibling queries,
            // identification and repositioning are all worked out relative to this DTM.
            _callerSystemTag = IocContainer.Resolve<IDtmContainer>().SystemTag;
        }

        #endregion

        #region ITopology Methods

        /// <summary>
        /// Gets the parent nodes. <see cref="ITopology.GetParentNodes"/>
        /// </summary>
        /// <returns>A collection of parent nodes.</returns>
        public ParentTopologyNodes GetParentNodes()
        {
            var getParentNodes = new GetParentNodesJob(this, _callerSystemTag);
            object tmp = getParentNodes.Execute();

            // The "as" cast means a job result of an unexpected type reaches the caller as null
            // instead of an exception.
            ParentTopologyNodes result = tmp as ParentTopologyNodes;

            return result;
        }

        /// <summary>
        /// Gets the child nodes. <see cref="ITopology.GetChildNodes"/>
        /// </summary>
        /// <param name="channelReference">The channel reference.</param>
        /// <returns>A collection of child nodes.</returns>
        public ChildTopologyNodes GetChildNodes(ChannelReference channelReference)
        {
            var getChildNodes = new GetChildNodesJob(this, channelReference);
            object tmp = getChildNodes.Execute();

            ChildTopologyNodes result = tmp as ChildTopologyNodes;

            return result;
        }

        /// <summary>
        /// Gets the sibling nodes. <see cref="ITopology.GetSiblingNodes"/>
        /// </summary>
        /// <param name="filter">The filter.</param>
        /// <returns>A collection of sibling nodes.</returns>
        public SiblingTopologyNodes GetSiblingNodes(SiblingFilter filter)
        {
            var getSiblingNodesParentList = new GetSiblingNodesJob(this, _callerSystemTag, filter);
            object tmp = getSiblingNodesParentList.Execute();

            SiblingTopologyNodes result = tmp as SiblingTopologyNodes;

            return result;
        }

        /// <summary>
        /// Gets the DTM info list containing the available device DTMs.
        /// </summary>
        public FdtList<DtmInfo> GetDtmInfoList()
        {
            IDtmCatalogProxy catalogProxy = _frameProject.GetCatalogProxy();
            var job = new GetDtmInfoListJob(this, catalogProxy);

            object tmp = job.Execute();
            FdtList<DtmInfo> result = tmp as FdtList<DtmInfo>;

            return result;
        }

        /// <summary>
        /// Gets the supported types of the given DTM, starts Identification process. <see cref="ITopology.BeginGetSupportedTypes"/>
        /// </summary>
        /// <param name="dtmInfo">The DTM info.</param>
        /// <param name="progress">The progress callback.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="asyncState">State of the async.</param>
        /// <returns>The result.</returns>
        public IAsyncResult BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            if (dtmInfo == null)
            {
                throw new ArgumentNullException("dtmInfo");
            }

            IDtmCatalogProxy catalogProxy = _frameProject.GetCatalogProxy();

            var job = new GetSupportedTypesJob(this, _callerSystemTag, catalogProxy, dtmInfo);

            // Identification runs asynchronously. Errors raised in the job come back from
            // EndGetSupportedTypes and not from this call.
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// Ends the asynchronous start identification. <see cref="ITopology.EndGetSupportedTypes"/>
        /// </summary>
        /// <param name="asyncResult">The async result.</param>
        /// <returns>A result of the identification process.</returns>
        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            object tmp = _callbackQueue.GetResult(asyncResult);

            // A hard cast is used here. A null result from the queue would throw
            // NullReferenceException.
            return (FdtList<TypeInfo>)tmp;
        }
        
        /// <summary>
        /// Gets the device identification info. <see cref="ITopology.GetDeviceIdentInfo"/>
        /// </summary>
        /// <param name="typeId">The type id.</param>
        /// <param name="busCategory">The bus category.</param>
        /// <returns>An array of device ident infos.</returns>
        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            IDtmCatalogProxy catalogProxy = _frameProject.GetCatalogProxy();
            var job = new GetDeviceIdentInfoJob(this, catalogProxy, typeId, busCategory);

            object tmp = job.Execute();
            FdtList<DeviceIdentInfo> result = tmp as FdtList<DeviceIdentInfo>;

            return result;
        }

        /// <summary>
        /// Adds the child. <see cref="ITopology.BeginAddChild"/>
        /// </summary>
        /// <param name="dtmTypeInfo">Type of the DTM.</param>
        /// <param name="destinationChannel">The destination channel.</param>
        /// <param name="dtmSystemTagOfNewPredecessor">The DTM system tag of the new predecessor.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="asyncState">State of the async.</param>
        /// <returns>The result.</returns>
        public IAsyncResult BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            if (dtmTypeInfo == null)
            {
                throw new ArgumentNullException("dtmTypeInfo");
            }
            if (destinationChannel == null)
            {
                throw new ArgumentNullException("destinationChannel");
            }

            // The type is looked up in the catalog before the job is queued, so a device type that
            // is not in the catalog fails right away, at the call.
            TypeInfoProvider typeInfoProvider = ((DtmList)_frameProject.DTMs).GetTypeInfoProviderFromCatalog(dtmTypeInfo);
            if (typeInfoProvider == null)
            {
                throw new ArgumentException("Device type not found in catalog.", "dtmTypeInfo");
            }

            var job = new AddChildJob(this, typeInfoProvider, destinationChannel, dtmSystemTagOfNewPredecessor);

            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// Ends the asynchronous add child. <see cref="ITopology.EndAddChild"/>
        /// </summary>
        /// <param name="asyncResult">The async result.</param>
        /// <returns>IAsync.</returns>
        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            object tmp = _callbackQueue.GetResult(asyncResult);
            // This unboxing requires the job to have produced a Guid. AddChildJob yields
            // Guid.Empty when it adds nothing.
            return (Guid)tmp;
        }

        /// <summary>
        /// Repositions the child. <see cref="ITopology.BeginRepositionChild"/>
        /// </summary>
        /// <param name="dtmSystemTagOfChildToReposition">The DTM system tag of child to reposition.</param>
        /// <param name="dtmSystemTagOfNewPredecessor">The DTM system tag of the new predecessor.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="asyncState">State of the async.</param>
        /// <returns>The result.</returns>
        public IAsyncResult BeginRepositionChild(Guid dtmSystemTagOfChildToReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // An empty tag is rejected here. The predecessor may be Guid.Empty, which means
            // placing the child first.
            if (dtmSystemTagOfChildToReposition == Guid.Empty)
            {
                throw new ArgumentNullException("dtmSystemTagOfChildToReposition");
            }
            // The parent is always the calling DTM, so a DTM can only reposition its own children.
            var job = new RepositionChildJob(
                this, dtmSystemTagOfChildToReposition, _callerSystemTag, dtmSystemTagOfNewPredecessor);

            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// Ends the asynchronous reposition child. <see cref="ITopology.EndRepositionChild"/>
        /// </summary>
        /// <param name="asyncResult">The async result.</param>
        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            _callbackQueue.GetResult(asyncResult);
        }

        /// <summary>
        /// Removes the child. <see cref="ITopology.BeginRemoveChild"/>
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="sourceChannel">The source channel.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="asyncState">State of the async.</param>
        /// <returns>The result.</returns>
        public IAsyncResult BeginRemoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, AsyncCallback callback, object asyncState)
        {
            // Unlike the other Begin methods, this one does no argument checks at the call.
            // Invalid input shows up only in EndRemoveChild.
            var job = new RemoveChildJob(this, dtmSystemTag, sourceChannel);
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// Ends the asynchronous remove child. <see cref="ITopology.EndRemoveChild"/>
        /// </summary>
        /// <param name="asyncResult">The async result.</param>
        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            _callbackQueue.GetResult(asyncResult);
        }

        /// <summary>
        /// Moves the child. <see cref="ITopology.BeginMoveChild"/>
        /// </summary>
        /// <param name="dtmSystemTag">The DTM system tag.</param>
        /// <param name="sourceChannel">The source channel.</param>
        /// <param name="destinationChannel">The destination channel.</param>
        /// <param name="dtmSystemTagOfNewPredecessor">The DTM system tag of new predecessor.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="asyncState">State of the async.</param>
        /// <returns>The result.</returns>
        public IAsyncResult BeginMoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var job = new MoveDtmJob(this, dtmSystemTag, sourceChannel, destinationChannel, dtmSystemTagOfNewPredecessor);
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// Ends the asynchronous move child. <see cref="ITopology.EndMoveChild"/>
        /// </summary>
        /// <param name="asyncResult">The async result.</param>
        public void EndMoveChild(IAsyncResult asyncResult)
        {
            _callbackQueue.GetResult(asyncResult);
        }

        /// <summary>
        /// Gets a instance as a Dtm proxy. <see cref="ITopology.BeginGetDtm"/>
        /// </summary>
        /// <param name="dtmSystemTag">A reference to a FdtDtmInstance within the frame topology.</param>
        /// <param name="callback">The callback.</param>
        /// <param name="asyncState">State of the async.</param>
        /// <returns>A IAsyncResult.</returns>
        public IAsyncResult BeginGetDtm(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            var job = new GetDtmJob(this, dtmSystemTag);
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        /// <summary>
        /// Ends the inquiry of the instance in the async io. <see cref="ITopology.EndGetDtm"/>
        /// <param name="asyncResult">The IAsyncResult that is returned by BeginInquireInstanceInfos.</param>
        /// <returns>a <see cref="IDtmProxy"/> instance. Must not be null.</returns>
        /// </summary>
        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            object tmp = _callbackQueue.GetResult(asyncResult);
            // A proxy of an unexpected type, or a missing proxy, is returned as null. Failures in
            // the job come through GetResult as exceptions.
            return tmp as IDtmProxy;
        }

        #endregion
    }
}
