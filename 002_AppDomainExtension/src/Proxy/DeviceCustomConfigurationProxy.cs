/*
 * Forwards the two asynchronous operations of an IDeviceCustomConfiguration to a marshaller in
 * another application domain. Each Begin method wraps the callback, sends any argument as a
 * carrier, and returns a CallerAsyncResultCarrier holding the callee's result and asyncState. Each
 * End method pulls the callee result out of that carrier and forwards it. Neither operation takes
 * a progress callback or has a Cancel method here.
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
    /// Stands for an object's IDeviceCustomConfiguration in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DeviceCustomConfigurationProxy : ProxyBase, IDeviceCustomConfiguration
    {
        internal DeviceCustomConfigurationProxy(IDeviceCustomConfigurationRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        internal IDeviceCustomConfigurationRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            try
            {
                // Remoting and unloaded-domain exceptions are swallowed; any other exception
                // propagates.
                WrappedMarshaller.Disconnect();
            }
            catch (System.Runtime.Remoting.RemotingException)
            {
            }
            catch (AppDomainUnloadedException)
            {
            }
        }

        public IAsyncResult BeginGetAllDataInfo(AsyncCallback callback, object asyncState)
        {
            // A null callback becomes an empty delegate, so the holder always has a delegate to
            // invoke.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // Only the callback holder crosses to the other domain. asyncState is not sent; it is
            // kept in the carrier made on the next line.
            var calleeAsyncResult = WrappedMarshaller.BeginGetAllDataInfo(callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The carrier exists only after the remote call returns, so it is attached to the
            // holder now; the callback then receives this carrier.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public DataInfo EndGetAllDataInfo(IAsyncResult asyncResult)
        {
            // The cast accepts only a result returned by this proxy's BeginGetAllDataInfo. A null
            // carrier from the marshaller gives null; otherwise the DataInfo is unwrapped.
            var result = WrappedMarshaller.EndGetAllDataInfo(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
            return result == null ? null : result.Get();
        }

        public IAsyncResult BeginEnableParameters(FdtList<IdReference> accessibleDataItemIds, AsyncCallback callback, object asyncState)
        {
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // The id list is sent as a parameter carrier rather than passed directly.
            var calleeAsyncResult = WrappedMarshaller.BeginEnableParameters(ParameterCarrierFactory.Create(accessibleDataItemIds), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void EndEnableParameters(IAsyncResult asyncResult)
        {
            // There is no result to return. The unwrapped callee result is handed to the
            // marshaller's EndEnableParameters, and any exception it throws reaches the caller.
            WrappedMarshaller.EndEnableParameters(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }
    }
}
