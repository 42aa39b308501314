/*
 * Presents a DtmMessagingProxy as an IDtmMessaging. The supported private message types are read
 * from Proxy, and batches of request messages are sent through the Begin/Cancel/End pattern, with
 * each call forwarded unchanged. Responses come back as a list from EndSendMessages. The progress
 * callback given to BeginSendMessages is typed on that same response list.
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
    /// Hands out an object's IDtmMessaging in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DtmMessagingLifetimeWrapper : LifetimeWrapperBase<DtmMessagingProxy>, IDtmMessaging
    {
        internal DtmMessagingLifetimeWrapper(DtmMessagingProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// Read from the proxy on each access; the wrapper keeps no copy.
        /// </summary>
        public DtmMessageTypes PrivateMessageTypes
        {
            get
            {
                return Proxy.PrivateMessageTypes;
            }
        }

        /// <summary>
        /// The IAsyncResult returned here is the proxy's own; keep it for CancelSendMessages or
        /// EndSendMessages.
        /// </summary>
        public IAsyncResult BeginSendMessages(FdtList<DtmRequestMessage> requests, ProgressCallback<FdtList<DtmResponseMessage>> progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginSendMessages(requests, progress, callback, asyncState);
        }

        /// <summary>
        /// Cancelling only forwards the handle, so it must be the one BeginSendMessages returned.
        /// </summary>
        public void CancelSendMessages(IAsyncResult asyncResult)
        {
            Proxy.CancelSendMessages(asyncResult);
        }

        public FdtList<DtmResponseMessage> EndSendMessages(IAsyncResult asyncResult)
        {
            return Proxy.EndSendMessages(asyncResult);
        }
    }
}
