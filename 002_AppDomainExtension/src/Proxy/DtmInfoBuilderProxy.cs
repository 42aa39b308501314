/*
 * Forwards each IDtmInfoBuilder call to a remoteable marshaller from another application domain
 * and converts values at that boundary. Outgoing local objects such as the trace are wrapped in
 * marshallers, and plain values go in parameter carriers. Returned carriers are unwrapped with
 * Get, and returned interfaces are wrapped in new proxies. Asynchronous calls pair a caller-side
 * callback holder with a caller-side result carrier, which the End call turns back into the
 * callee's result.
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
    /// Stands for an object's IDtmInfoBuilder in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmInfoBuilderProxy : ProxyBase, IDtmInfoBuilder
    {
        /// <summary>
        /// The marshaller is stored as given; a null one makes every later member throw
        /// NullReferenceException.
        /// </summary>
        internal DtmInfoBuilderProxy(IDtmInfoBuilderRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDtmInfoBuilderRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        /// <summary>
        /// Each read wraps the returned marshaller in a new StaticFunctionInformationProxy, so two
        /// reads give distinct objects; a null marshaller gives null.
        /// </summary>
        public IStaticFunctionInformation StaticFunctions
        {
            get
            {
                var value = WrappedMarshaller.StaticFunctions;
                return value == null ? null : new StaticFunctionInformationProxy(value);
            }
        }

        public void Init(string dtmRootPath, string dtmInitData, ITrace trace)
        {
            // A null trace stays null; otherwise it is wrapped in a TraceMarshaller before it is
            // handed to the other domain.
            WrappedMarshaller.Init(dtmRootPath, dtmInitData, trace == null ? null : new TraceMarshaller(trace));
        }

        public DtmInfo GetDtmInfo()
        {
            var result = WrappedMarshaller.GetDtmInfo();
            // A null carrier maps to null; otherwise Get unwraps the DtmInfo sent back.
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A missing callback is replaced by an empty delegate, so the holder always wraps one.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            var calleeAsyncResult = WrappedMarshaller.BeginGetSupportedTypes(progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The holder must exist before the Begin call, but the caller-side carrier needs the
            // callee's result from that call, so the carrier is attached to the holder afterwards.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            // Only the carrier returned by BeginGetSupportedTypes is accepted: another
            // IAsyncResult throws InvalidCastException and null throws NullReferenceException.
            var result = WrappedMarshaller.EndGetSupportedTypes(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            var result = WrappedMarshaller.GetDeviceIdentInfo(typeId, ParameterCarrierFactory.Create(busCategory));
            return result == null ? null : result.Get();
        }

        public Icon GetFdtIcon(string id)
        {
            var result = WrappedMarshaller.GetFdtIcon(id);
            return result == null ? null : result.Get();
        }

        public Bitmap GetFdtBitmap(string id)
        {
            var result = WrappedMarshaller.GetFdtBitmap(id);
            return result == null ? null : result.Get();
        }

        public void Dispose()
        {
            // Dispose is forwarded with no try block, so a RemotingException or
            // AppDomainUnloadedException reaches the caller, unlike in Disconnect.
            WrappedMarshaller.Dispose();
        }
    }
}
