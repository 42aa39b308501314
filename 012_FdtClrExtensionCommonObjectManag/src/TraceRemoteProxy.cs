using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.Frame;
using Fdt.ClrExtension.Common.Messages;
using System.Runtime.Serialization;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    /// <summary>
    /// Class animplement #ITrace functionality on remote side of ClrExtension.
    /// Uses given #IGenericInvocation instance to transmit method calls to the
    /// the configured TargetObject and processes the result of these method calls.
    /// </summary>
    internal class TraceRemoteProxy : RemoteProxyBase, ITrace
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="TraceRemoteProxy"/> class.
        /// </summary>
        /// <param name="objectReference">The object reference.</param>
        /// <param name="managedObjectTable">The managed object table.</param>
        /// <param name="remoteInvocation">The remote invocation.</param>
        public TraceRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation):
            base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #region ITrace Member

        /// <summary>
        /// Traces the event.
        /// </summary>
        /// <param name="eventType">Type of the event.</param>
        /// <param name="classification">The classification.</param>
        /// <param name="message">The message.</param>
        /// <param name="data">The data.</param>
        void ITrace.TraceEvent(TraceEventType eventType, string classification, 
            string message, params ISerializable[] data)
        {
            // This overload sends four arguments under the same name "TraceEvent" as the
            // three-argument overload; the generic types are what tell the two apart.
            InvokeSynchroneousMethodVoid<TraceEventType, string, string, ISerializable[]>("TraceEvent", eventType, classification, message, data);
        }

        /// <summary>
        /// Traces an event, supplying the #ITrace callback with the data passed as a parameter.
        /// </summary>
        /// <param name="eventType">Type of the event.</param>
        /// <param name="classification">The classification.</param>
        /// <param name="message">The message.</param>
        void ITrace.TraceEvent(TraceEventType eventType, string classification,
            string message)
        {
            // Calls without extra data go through this three-argument form.
            InvokeSynchroneousMethodVoid<TraceEventType, string, string>("TraceEvent", eventType, classification, message);
        }

        #endregion
    }
}
