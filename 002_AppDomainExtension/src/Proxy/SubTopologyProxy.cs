/*
 * Forwards sub-topology checks and child notifications to a marshaller in another application
 * domain. Each operation is a Begin/End pair. Begin wraps any TypeInfo or address list in a
 * parameter carrier, passes Guid tags and the address mode as they are, wraps the completion
 * callback in a holder, and returns a caller-side carrier around the callee's result. Each End
 * method needs that same carrier, unwraps the callee's result from it and returns the marshaller's
 * answer; the validation pairs answer with a bool. Only BeginSetChildrenAddresses takes a progress
 * callback, and the class has no Cancel method.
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
using AppDomainExtension.Proxy;

namespace AppDomainExtension
{
    /// <summary>
    /// Stands for an object's ISubTopology in another application domain and calls it through its marshaller.
    /// </summary>
    internal class SubTopologyProxy : ProxyBase, ISubTopology
    {
        internal SubTopologyProxy(ISubTopologyRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        /// <summary>
        /// Assigned only in the constructor; every Begin and End method below calls through it.
        /// </summary>
        internal ISubTopologyRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Only these two exception types are swallowed; any other exception from the
                // marshaller reaches the caller.
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public IAsyncResult BeginValidateAddChild(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            // A null callback becomes an empty delegate so the holder never wraps null; every
            // Begin method in this class does the same.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The TypeInfo crosses as a carrier, while the two Guid tags cross as values.
            var calleeAsyncResult = WrappedMarshaller.BeginValidateAddChild(ParameterCarrierFactory.Create(typeInfo), dtmSystemTag, dtmSystemTagOfPredecessor, callbackHolder);
            // Without a progress holder, asyncState is never sent to the marshaller; it stays on
            // this side in the caller-side carrier.
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // Set after the marshaller returns, because the carrier it receives wraps the callee's
            // result.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public bool EndValidateAddChild(IAsyncResult asyncResult)
        {
            // Any CallerAsyncResultCarrier passes the cast. Another IAsyncResult type throws
            // InvalidCastException, and null fails when GetCalleAsyncResultCarrier is called.
            return WrappedMarshaller.EndValidateAddChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginValidateRepositionChild(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Repositioning carries no TypeInfo, so only the two tags and the callback holder are
            // passed.
            var calleeAsyncResult = WrappedMarshaller.BeginValidateRepositionChild(dtmSystemTag, dtmSystemTagOfPredecessor, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public bool EndValidateRepositionChild(IAsyncResult asyncResult)
        {
            // Returns the marshaller's bool unchanged.
            return WrappedMarshaller.EndValidateRepositionChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginChildAdded(TypeInfo typeInfo, Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Takes the same arguments as BeginValidateAddChild. This proxy does not check that a
            // validation came first; that order is left to its callers.
            var calleeAsyncResult = WrappedMarshaller.BeginChildAdded(ParameterCarrierFactory.Create(typeInfo), dtmSystemTag, dtmSystemTagOfPredecessor, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndChildAdded(IAsyncResult asyncResult)
        {
            // Has no result; it only completes the call on the marshaller with the unwrapped
            // callee result.
            WrappedMarshaller.EndChildAdded(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginChildRepositioned(Guid dtmSystemTag, Guid dtmSystemTagOfPredecessor, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Like BeginValidateRepositionChild, this sends only the two tags and the holder.
            var calleeAsyncResult = WrappedMarshaller.BeginChildRepositioned(dtmSystemTag, dtmSystemTagOfPredecessor, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndChildRepositioned(IAsyncResult asyncResult)
        {
            // This requires the carrier returned by BeginChildRepositioned, as every End method
            // here does.
            WrappedMarshaller.EndChildRepositioned(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginValidateRemoveChild(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // A removal names the child only by its tag; no predecessor is involved.
            var calleeAsyncResult = WrappedMarshaller.BeginValidateRemoveChild(dtmSystemTag, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public bool EndValidateRemoveChild(IAsyncResult asyncResult)
        {
            // The bool comes straight from the marshaller.
            return WrappedMarshaller.EndValidateRemoveChild(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginChildRemoved(Guid dtmSystemTag, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Sends the same tag-only arguments as BeginValidateRemoveChild, again without
            // checking that validation happened first.
            var calleeAsyncResult = WrappedMarshaller.BeginChildRemoved(dtmSystemTag, callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndChildRemoved(IAsyncResult asyncResult)
        {
            // Completes the removal notification on the marshaller; nothing is returned.
            WrappedMarshaller.EndChildRemoved(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public IAsyncResult BeginSetChildrenAddresses(FdtList<DeviceAddressInfo> addressList, SetDeviceAddressMethod setAddressMode, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The address list crosses as a carrier and the mode as a value. The progress holder
            // is built only for a non-null callback and carries the same asyncState as the
            // returned result.
            var calleeAsyncResult = WrappedMarshaller.BeginSetChildrenAddresses(ParameterCarrierFactory.Create(addressList), setAddressMode, progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // As in the other Begin methods, this comes after the marshaller call because the
            // carrier wraps its result.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public FdtList<DeviceAddressInfo> EndSetChildrenAddresses(IAsyncResult asyncResult)
        {
            var result = WrappedMarshaller.EndSetChildrenAddresses(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            // A null carrier gives a null list; otherwise Get unwraps the addresses returned by
            // the other domain.
            return result == null ? null : result.Get();
        }
    }
}
