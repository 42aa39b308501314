/*
 * Forwards every ITopology call to the wrapped object through call interactors from
 * InfrastructureService. The node, DTM-info and device-ident queries run as synchronous calls that
 * return the wrapped result directly. The other operations are Begin/End pairs. Begin creates an
 * async call interactor, starts the wrapped Begin method through it and returns that interactor as
 * the IAsyncResult. End checks it with CheckAsyncResult, reads the result through EndXyz and
 * disposes it. Only BeginGetSupportedTypes carries a progress callback; the child operations and
 * GetDtm pass null progress and use BeginXyzA.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts ITopology.
    /// </summary>
    internal class TopologyInteractor : Interactor<ITopology>, ITopology
    {
        /// <summary>
        /// A new synchronous call interactor is created for each call, and none is kept between
        /// calls.
        /// </summary>
        public ParentTopologyNodes GetParentNodes()
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<ParentTopologyNodes>(WrappedObject.GetParentNodes);
        }

        /// <summary>
        /// The generic arguments list the parameter type first and the result type last; the
        /// channel reference is passed on as the wrapped call's argument.
        /// </summary>
        public ChildTopologyNodes GetChildNodes(ChannelReference channelReference)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<ChannelReference, ChildTopologyNodes>(WrappedObject.GetChildNodes, channelReference);
        }

        public SiblingTopologyNodes GetSiblingNodes(SiblingFilter filter)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<SiblingFilter, SiblingTopologyNodes>(WrappedObject.GetSiblingNodes, filter);
        }

        public FdtList<DtmInfo> GetDtmInfoList()
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<FdtList<DtmInfo>>(WrappedObject.GetDtmInfoList);
        }

        /// <summary>
        /// Progress, callback and state are given both to the interactor factory and to BeginXyzPa,
        /// together with the DTM info.
        /// </summary>
        public IAsyncResult BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, progress, callback, asyncState);
            asyncCallInteractor.BeginXyzPa(WrappedObject.BeginGetSupportedTypes, dtmInfo, progress, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// CheckAsyncResult maps the IAsyncResult back to its async call interactor. EndXyz then
        /// yields the type list, and only after that is the interactor disposed.
        /// </summary>
        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            FdtList<TypeInfo> result = asyncCallInteractor.EndXyz(WrappedObject.EndGetSupportedTypes);
            asyncCallInteractor.Dispose();
            return result;
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall<Guid, BusCategory, FdtList<DeviceIdentInfo>>(WrappedObject.GetDeviceIdentInfo, typeId, busCategory);
        }

        /// <summary>
        /// There is no progress callback here, so the interactor is created with null progress and
        /// the call is started through BeginXyzA.
        /// </summary>
        public IAsyncResult BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginAddChild, dtmTypeInfo, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// The Guid from the wrapped EndAddChild is taken before the interactor is disposed.
        /// </summary>
        public Guid EndAddChild(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            Guid result = asyncCallInteractor.EndXyz(WrappedObject.EndAddChild);
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// The tags are passed in this order: first the child to reposition, then the new
        /// predecessor.
        /// </summary>
        public IAsyncResult BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginRepositionChild, dtmSystemTagOfChildtoReposition, dtmSystemTagOfNewPredecessor, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// There is no result, but EndXyz is still called so the wrapped EndRepositionChild runs
        /// before disposal.
        /// </summary>
        public void EndRepositionChild(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndRepositionChild);
            asyncCallInteractor.Dispose();
        }

        public IAsyncResult BeginRemoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginRemoveChild, dtmSystemTag, sourceChannel, callback, asyncState);
            return asyncCallInteractor;
        }

        public void EndRemoveChild(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndRemoveChild);
            asyncCallInteractor.Dispose();
        }

        /// <summary>
        /// Passes the tag, the source channel, the destination channel and the new predecessor tag
        /// to the wrapped BeginMoveChild, in that order.
        /// </summary>
        public IAsyncResult BeginMoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginMoveChild, dtmSystemTag, sourceChannel, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
            return asyncCallInteractor;
        }

        public void EndMoveChild(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            asyncCallInteractor.EndXyz(WrappedObject.EndMoveChild);
            asyncCallInteractor.Dispose();
        }

        public IAsyncResult BeginGetDtm(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            var asyncCallInteractor = InfrastructureService.CreateAsyncCallInteractor(this, null, callback, asyncState);
            asyncCallInteractor.BeginXyzA(WrappedObject.BeginGetDtm, dtmSystemTag, callback, asyncState);
            return asyncCallInteractor;
        }

        /// <summary>
        /// The DTM proxy comes from the wrapped EndGetDtm, and the interactor is disposed before
        /// the proxy is returned.
        /// </summary>
        public IDtmProxy EndGetDtm(IAsyncResult asyncResult)
        {
            var asyncCallInteractor = CheckAsyncResult(asyncResult);
            IDtmProxy result = asyncCallInteractor.EndXyz(WrappedObject.EndGetDtm);
            asyncCallInteractor.Dispose();
            return result;
        }

        /// <summary>
        /// ITopology events are not hooked here, so both hooks are empty.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
