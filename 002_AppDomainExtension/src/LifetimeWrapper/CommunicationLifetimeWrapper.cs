/*
 * Implements ICommunication as a pass-through to a CommunicationProxy for three asynchronous
 * Begin/End operations: connect, communication request and disconnect. Each Begin call returns the
 * proxy's IAsyncResult, which the caller must pass back to the matching Cancel or End call.
 * Connect and communication requests can be cancelled, but disconnect has no cancel method here.
 * The wrapper keeps no state, so pairing the right handle with the right End call is left to the
 * caller.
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
    /// Hands out an object's ICommunication in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class CommunicationLifetimeWrapper : LifetimeWrapperBase<CommunicationProxy>, ICommunication
    {
        internal CommunicationLifetimeWrapper(CommunicationProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// The abort callback is forwarded alongside the progress and completion callbacks without
        /// being wrapped.
        /// </summary>
        public IAsyncResult BeginConnect(ConnectRequest request, AbortCallback abortCallback, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginConnect(request, abortCallback, progress, callback, asyncState);
        }

        public void CancelConnect(IAsyncResult asyncResult)
        {
            Proxy.CancelConnect(asyncResult);
        }

        public ConnectResponse EndConnect(IAsyncResult asyncResult)
        {
            return Proxy.EndConnect(asyncResult);
        }

        /// <summary>
        /// The communication reference and the progress callback typed on
        /// FdtList&lt;TransactionResponse&gt; go to the proxy unchanged.
        /// </summary>
        public IAsyncResult BeginCommunicationRequest(FdtList<TransactionRequest> request, Guid communicationReference, ProgressCallback<FdtList<TransactionResponse>> progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginCommunicationRequest(request, communicationReference, progress, callback, asyncState);
        }

        public void CancelCommunicationRequest(IAsyncResult asyncResult)
        {
            Proxy.CancelCommunicationRequest(asyncResult);
        }

        /// <summary>
        /// Returns the proxy's response list as is; the handle must come from
        /// BeginCommunicationRequest.
        /// </summary>
        public FdtList<TransactionResponse> EndCommunicationRequest(IAsyncResult asyncResult)
        {
            return Proxy.EndCommunicationRequest(asyncResult);
        }

        /// <summary>
        /// Unlike connect and requests, disconnect takes no abort callback and has no Cancel
        /// counterpart.
        /// </summary>
        public IAsyncResult BeginDisconnect(DisconnectRequest request, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginDisconnect(request, progress, callback, asyncState);
        }

        /// <summary>
        /// Completes a BeginDisconnect; nothing here checks that the handle came from that call.
        /// </summary>
        public DisconnectResponse EndDisconnect(IAsyncResult asyncResult)
        {
            return Proxy.EndDisconnect(asyncResult);
        }
    }
}
