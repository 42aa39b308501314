/*
 * Forwards the two ITrace.TraceEvent overloads to a remote object, both under the operation name
 * "TraceEvent" and told apart only by their argument lists.
 */
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class TraceRemoteProxy : RemoteProxyBase, ITrace
    {
        public TraceRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
        : base(objectReference, managedObjectTable, remoteInvocation)
        {
            
        }


        void ITrace.TraceEvent(TraceEventType eventType, string classification, string message, params ISerializable[] data)
        {
            // data travels as one ISerializable[] argument; a caller passing no extra items yields
            // an empty array, while an explicit null stays null.
            InvokeSynchroneousMethodVoid<TraceEventType, string, string, ISerializable[]>("TraceEvent", eventType, classification, message, data);
        }


        void ITrace.TraceEvent(TraceEventType eventType, string classification, string message)
        {
            // Three type arguments, so this overload sends no data argument at all.
            InvokeSynchroneousMethodVoid<TraceEventType, string, string>("TraceEvent", eventType, classification, message);
        }
    }
}
