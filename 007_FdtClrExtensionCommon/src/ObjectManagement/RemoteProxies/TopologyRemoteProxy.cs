/*
 * Exposes the ITopology operations as calls on a remote object: each member hands its operation
 * name as a string, plus its arguments, to a helper inherited from RemoteProxyBase and returns
 * what that helper gives back. Plain queries go through InvokeSynchroneousMethod, whose first type
 * argument is the result type and whose remaining type arguments are the argument types in order.
 * Long operations come as Begin/End pairs, and the IAsyncResult a Begin method returns is what the
 * caller must later hand to the matching End method to collect the result or completion. The class
 * keeps no state of its own beyond what the base constructor receives.
 */
using System;
using Port = System.String;
using Fdt.Communication;
using Fdt.Frame;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.Messages;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Every ITopology member is implemented explicitly, so callers reach these members only
    /// through an ITopology reference and not through this class type.
    /// </summary>
    internal class TopologyRemoteProxy : RemoteProxyBase, ITopology
    {
        /// <summary>
        /// All three arguments go straight to RemoteProxyBase; nothing is stored here.
        /// </summary>
        public TopologyRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        ParentTopologyNodes ITopology.GetParentNodes()
        {
            // The string, not the C# member name, names the remote operation, so renaming the
            // interface member leaves the call unchanged while editing the string changes which
            // operation is called.
            return InvokeSynchroneousMethod<ParentTopologyNodes>("GetParentNodes");
        }

        ChildTopologyNodes ITopology.GetChildNodes(ChannelReference channelReference)
        {
            return InvokeSynchroneousMethod<ChildTopologyNodes, ChannelReference>("GetChildNodes", channelReference);
        }

        SiblingTopologyNodes ITopology.GetSiblingNodes(SiblingFilter filter)
        {
            return InvokeSynchroneousMethod<SiblingTopologyNodes, SiblingFilter>("GetSiblingNodes", filter);
        }

        Fdt.FdtList<Fdt.Dtm.DtmInfo> ITopology.GetDtmInfoList()
        {
            return InvokeSynchroneousMethod<Fdt.FdtList<Fdt.Dtm.DtmInfo>>("GetDtmInfoList");
        }

        IAsyncResult ITopology.BeginGetSupportedTypes(Fdt.Dtm.DtmInfo dtmInfo, Fdt.ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // progress, callback and asyncState go to the helper untouched; only dtmInfo is listed
            // as a typed argument.
            return InvokeBeginAsyncMethod<Fdt.Dtm.DtmInfo>("BeginGetSupportedTypes", dtmInfo, progress, callback, asyncState);
        }

        Fdt.FdtList<Fdt.Dtm.TypeInfo> ITopology.EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            // The End call names its own operation string rather than reusing the Begin one, and
            // the type argument fixes what the result is read as.
            return InvokeEndAsyncMethod<Fdt.FdtList<Fdt.Dtm.TypeInfo>>("EndGetSupportedTypes", asyncResult);
        }

        Fdt.FdtList<Fdt.Dtm.DeviceIdentInfo> ITopology.GetDeviceIdentInfo(Guid typeId, Fdt.BusCategory busCategory)
        {
            return InvokeSynchroneousMethod<Fdt.FdtList<Fdt.Dtm.DeviceIdentInfo>, Guid, Fdt.BusCategory>("GetDeviceIdentInfo", typeId, busCategory);
        }

        IAsyncResult ITopology.BeginAddChild(Fdt.Dtm.TypeInfo dtmTypeInfo, ChannelReference destinationChannel, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod<Fdt.Dtm.TypeInfo, ChannelReference, Guid>("BeginAddChild", dtmTypeInfo, destinationChannel, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        Guid ITopology.EndAddChild(IAsyncResult asyncResult)
        {
            // Yields a Guid, whereas the End methods with no result use InvokeEndAsyncMethodVoid
            // instead.
            return InvokeEndAsyncMethod<Guid>("EndAddChild", asyncResult);
        }

        IAsyncResult ITopology.BeginRepositionChild(Guid dtmSystemTagOfChildtoReposition, Guid dtmSystemTagOfNewPredecessor, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod<Guid, Guid>("BeginRepositionChild", dtmSystemTagOfChildtoReposition, dtmSystemTagOfNewPredecessor, callback, asyncState);
        }

        void ITopology.EndRepositionChild(IAsyncResult asyncResult)
        {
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
            return InvokeEndAsyncMethod<IDtmProxy>("EndGetDtm", asyncResult);
        }
    }
}
