/*
 * Exposes ISubTopology by forwarding each child operation to the proxy held by
 * LifetimeWrapperBase. The operations come in groups: validating an add, a reposition or a
 * removal, reporting that a child was added, repositioned or removed, and setting the children's
 * addresses. Each runs as a Begin call whose IAsyncResult the caller later hands to the matching
 * End, and no operation here has a Cancel. The wrapper keeps no state and does not link a
 * validation to the later report of the same change; that pairing is up to the caller.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Runtime.Serialization;
using AppDomainExtension.Carriers.AbortCallback;
using AppDomainExtension.Carriers.AsyncCallback;
using AppDomainExtension.Carriers.AsyncResult;
using AppDomainExtension.Carriers.CancelEvent;
using AppDomainExtension.Carriers.CloseMeRequest;
using AppDomainExtension.Carriers.FdtProgress;
using AppDomainExtension.Carriers.Parameter;
using AppDomainExtension.Carriers.SubscriptionCallback;
using Fdt;
using Fdt.ClrExtension;
using Fdt.Communication;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.Comparison;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.AuditTrail;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;

namespace AppDomainExtension.LifetimeWrapper
{
    /// <summary>
    /// Hands out an object's ISubTopology in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class SubTopologyLifetimeWrapper : LifetimeWrapperBase<SubTopologyProxy>, ISubTopology
    {
        internal SubTopologyLifetimeWrapper(SubTopologyProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// The type info, the child's system tag and its predecessor's tag are forwarded in that
        /// order; swapping the two Guids would describe a different position.
        /// </summary>
        public IAsyncResult BeginValidateAddChild(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginValidateAddChild(typeInfo, dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
        }

        public bool EndValidateAddChild(IAsyncResult asyncResult)
        {
            // Returns the proxy's yes or no answer as is; a false result does not stop the caller
            // from going on.
            return Proxy.EndValidateAddChild(asyncResult);
        }

        /// <summary>
        /// Takes no TypeInfo, unlike the add validation, since only the child's tag and its new
        /// predecessor are passed.
        /// </summary>
        public IAsyncResult BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginValidateRepositionChild(dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
        }

        public bool EndValidateRepositionChild(IAsyncResult asyncResult)
        {
            return Proxy.EndValidateRepositionChild(asyncResult);
        }

        /// <summary>
        /// Same arguments as BeginValidateAddChild, but reports a completed add rather than asking
        /// whether it is allowed.
        /// </summary>
        public IAsyncResult BeginChildAdded(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginChildAdded(typeInfo, dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
        }

        public void EndChildAdded(IAsyncResult asyncResult)
        {
            Proxy.EndChildAdded(asyncResult);
        }

        /// <summary>
        /// Same two Guids as BeginValidateRepositionChild, reporting the completed move.
        /// </summary>
        public IAsyncResult BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginChildRepositioned(dtmSystemTag, dtmSystemTagOfPredecessor, callback, asyncState);
        }

        public void EndChildRepositioned(IAsyncResult asyncResult)
        {
            Proxy.EndChildRepositioned(asyncResult);
        }

        /// <summary>
        /// Only the child's system tag is needed; no predecessor is passed for a removal.
        /// </summary>
        public IAsyncResult BeginValidateRemoveChild(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginValidateRemoveChild(dtmSystemTag, callback, asyncState);
        }

        public bool EndValidateRemoveChild(IAsyncResult asyncResult)
        {
            return Proxy.EndValidateRemoveChild(asyncResult);
        }

        /// <summary>
        /// Reports the completed removal, taking the same single tag as BeginValidateRemoveChild.
        /// </summary>
        public IAsyncResult BeginChildRemoved(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginChildRemoved(dtmSystemTag, callback, asyncState);
        }

        public void EndChildRemoved(IAsyncResult asyncResult)
        {
            Proxy.EndChildRemoved(asyncResult);
        }

        /// <summary>
        /// The address list, the address mode and the progress callback go to the proxy unchanged.
        /// </summary>
        public IAsyncResult BeginSetChildrenAddresses(FdtList<DeviceAddressInfo> addressList, SetDeviceAddressMethod setAddressMode, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginSetChildrenAddresses(addressList, setAddressMode, progress, callback, asyncState);
        }

        public FdtList<DeviceAddressInfo> EndSetChildrenAddresses(IAsyncResult asyncResult)
        {
            // Returns the proxy's FdtList of DeviceAddressInfo as is; the wrapper neither compares
            // it with the list that was sent nor copies it.
            return Proxy.EndSetChildrenAddresses(asyncResult);
        }
    }
}
