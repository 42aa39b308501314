using System;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Frame;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Class animplement #ITopology functionality on remote side of ClrExtension.
    /// Uses given #IGenericInvocation instance to transmit method calls to the
    /// the configured TargetObject and processes the result of these method calls.
    /// </summary>
    internal class TopologyRemoteProxy : RemoteProxyBase, ITopology
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="TopologyRemoteProxy"/> class.
        /// </summary>
        /// <param name="objectReference">The object reference.</param>
        /// <param name="managedObjectTable">The managed object table.</param>
        /// <param name="remoteInvocation">The remote invocation.</param>
        public TopologyRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #region #ITopology Members

        /// <summary>
        /// Retrieves information about parent nodes in the #TopologyTree based on documentation of method GetParentNodes
        /// </summary>
        /// <returns>
        /// The ParentTopologyNodes associated with #TopologyTree nodes that calling object is connected up to. 
        /// If the #TopologyTree indicates no parent, for example root of tree branch, then empty TopologyNodes is returned.
        /// </returns>
        ParentTopologyNodes ITopology.GetParentNodes()
        {
            // The string is the member name looked up on the target object, so it has to match the
            // ITopology member exactly; a rename on either side fails only at run time.
            return InvokeSynchroneousMethod<ParentTopologyNodes>("GetParentNodes");
        }

        /// <summary>
        /// Retrieves information about child nodes in the #TopologyTree based on documentation of method GetChildNodes
        /// </summary>
        /// <param name="channelReference">The channel Reference.</param>
        /// <returns>
        /// The ChildTopologyNodes parsed according to Fdt specification
        /// </returns>
        ChildTopologyNodes ITopology.GetChildNodes(ChannelReference channelReference)
        {
            // The generic arguments give the result type first and then one type per argument, in
            // the same order as the values passed after the name.
            return InvokeSynchroneousMethod<ChildTopologyNodes, ChannelReference>("GetChildNodes", channelReference);
        }

        /// <summary>
        /// Retrieves information about sibling nodes in the #TopologyTree based on documentation of method GetSiblingNodes
        /// </summary>
        /// <param name="filter">A flag enumerator defining which sibling peer nodes shall be returned.</param>
        /// <returns>
        /// The SiblingTopologyNodes parsed according to Fdt specification
        /// </returns>
        SiblingTopologyNodes ITopology.GetSiblingNodes(SiblingFilter filter)
        {
            return InvokeSynchroneousMethod<SiblingTopologyNodes, SiblingFilter>("GetSiblingNodes", filter);
        }

        /// <summary>
        /// returns all DtmInfo supported by the Target DTM
        /// </summary>
        /// <returns>
        /// FdtList&lt;DtmInfo&lt;.
        /// </returns>
        FdtList<DtmInfo> ITopology.GetDtmInfoList()
        {
            return InvokeSynchroneousMethod<FdtList<DtmInfo>>("GetDtmInfoList");
        }

        IAsyncResult ITopology.BeginGetSupportedTypes(DtmInfo dtmInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // The progress callback is passed next to the AsyncCallback and state, and is not
            // counted among the generic argument types.
            return InvokeBeginAsyncMethod<DtmInfo>("BeginGetSupportedTypes", dtmInfo, progress, callback, asyncState);
        }

        FdtList<TypeInfo> ITopology.EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            // The asyncResult must be the one returned by the matching Begin call on this proxy,
            // and the End name is sent separately from the Begin name.
            return InvokeEndAsyncMethod<FdtList<TypeInfo>>("EndGetSupportedTypes", asyncResult);
        }

        FdtList<DeviceIdentInfo> ITopology.GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            return InvokeSynchroneousMethod<FdtList<DeviceIdentInfo>, Guid, BusCategory>("GetDeviceIdentInfo", typeId, busCategory);
        }

        IAsyncResult ITopology.BeginAddChild(TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // The three generic types match dtmTypeInfo, destinationChannel and the predecessor
            // tag in that order; swapping two arguments of the same type would go unnoticed.
            return InvokeBeginAsyncMethod<TypeInfo, ChannelReference, Guid>("BeginAddChild", dtmTypeInfo, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        Guid ITopology.EndAddChild(IAsyncResult asyncResult)
        {
            // The Guid returned is the system tag of the child created by BeginAddChild.
            return InvokeEndAsyncMethod<Guid>("EndAddChild", asyncResult);
        }

        IAsyncResult ITopology.BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // Both arguments are Guids, so the order of child tag and predecessor tag must stay as
            // the target expects.
            return InvokeBeginAsyncMethod<Guid, Guid>("BeginRepositionChild", dtmSystemTagOfChildtoReposition, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        void ITopology.EndRepositionChild(IAsyncResult asyncResult)
        {
            // Void End calls use the separate Void helper because there is no result to convert.
            InvokeEndAsyncMethodVoid("EndRepositionChild", asyncResult);
        }

        IAsyncResult ITopology.BeginRemoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod<Guid, ChannelReference>("BeginRemoveChild", dtmSystemTag, sourceChannel, callback, asyncState);
        }

        void ITopology.EndRemoveChild(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndRemoveChild", asyncResult);
        }

        IAsyncResult ITopology.BeginMoveChild(Guid dtmSystemTag, ChannelReference sourceChannel, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            // The two ChannelReference arguments are source then destination; the generic types
            // cannot tell them apart if swapped.
            return InvokeBeginAsyncMethod<Guid, ChannelReference, ChannelReference, Guid>("BeginMoveChild", dtmSystemTag, sourceChannel, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        void ITopology.EndMoveChild(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndMoveChild", asyncResult);
        }

        IAsyncResult ITopology.BeginGetDtm(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod<Guid>("BeginGetDtm", dtmSystemTag, callback, asyncState);
        }

        IDtmProxy ITopology.EndGetDtm(IAsyncResult asyncResult)
        {
            // The returned IDtmProxy comes back through the invocation channel rather than being
            // built here.
            return InvokeEndAsyncMethod<IDtmProxy>("EndGetDtm", asyncResult);
        }

        #endregion
    }
}
