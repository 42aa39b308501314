/*
 * Forwards trace events to the wrapped ITrace. Each call goes through a fresh synchronous call
 * interactor from InfrastructureService, and each overload maps onto the matching wrapped
 * overload.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using System.Runtime.Serialization;
using Fdt.Frame;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts ITrace.
    /// </summary>
    internal class TraceInteractor : Interactor<ITrace>, ITrace
    {
        /// <summary>
        /// The params array is passed on as one ISerializable[] argument rather than expanded.
        /// </summary>
        public void TraceEvent(TraceEventType eventType, string classification, string message, params ISerializable[] data)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<TraceEventType, string, string, ISerializable[]>(WrappedObject.TraceEvent, eventType, classification, message, data);
        }

        public void TraceEvent(TraceEventType eventType, string classification, string message)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall<TraceEventType, string, string>(WrappedObject.TraceEvent, eventType, classification, message);
        }

        /// <summary>
        /// No ITrace events are hooked, so both hooks are empty.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
