/*
 * Forwards process-image validation to a marshaller in another application domain and converts
 * values between the two sides. BeginValidateProcessImage wraps the argument, the progress
 * callback and the completion callback in carriers, calls the marshaller, and returns a
 * caller-side result carrier built around the callee's result. CancelValidateProcessImage and
 * EndValidateProcessImage cast their argument back to that carrier, take out the callee's result
 * and hand it to the marshaller. They must therefore be given the object that Begin returned.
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
    /// Stands for an object's IProcessImageValidation in another application domain and calls it through its marshaller.
    /// </summary>
    internal class ProcessImageValidationProxy : ProxyBase, IProcessImageValidation
    {
        internal ProcessImageValidationProxy(IProcessImageValidationRemoteable marshaller)
        {
            WrappedMarshaller = marshaller;
        }

        /// <summary>
        /// Set only in the constructor, so every call on this proxy goes through the same
        /// marshaller.
        /// </summary>
        internal IProcessImageValidationRemoteable WrappedMarshaller { get; private set; }

        /// <summary>
        /// Releases the marshaller in the other domain; an object whose domain is gone is already released.
        /// </summary>
        public override void Disconnect()
        {
            // Only these two exception types are swallowed; any other exception from the
            // marshaller reaches the caller.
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

        public IAsyncResult BeginValidateProcessImage(ProcessImageInfo processImageInfo, ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            // A null callback is replaced by an empty delegate, so the holder is never built
            // around null.
            var callbackHolder = new CallerAsyncCallbackHolder(callback ?? new AsyncCallback(delegate { }));
            // A progress holder is built only when a progress callback is given, and it carries
            // the same asyncState as the returned result.
            var calleeAsyncResult = WrappedMarshaller.BeginValidateProcessImage(ParameterCarrierFactory.Create(processImageInfo), progress == null ? null : new CallerFdtProgressCallbackHolder(progress, asyncState), callbackHolder);
            var asyncResult = new CallerAsyncResultCarrier(calleeAsyncResult, asyncState);
            // The holder gets the caller-side carrier only after the marshaller's Begin has
            // returned, because that carrier wraps the callee's result.
            callbackHolder.SetAsyncResult(asyncResult);
            return asyncResult;
        }

        public void CancelValidateProcessImage(IAsyncResult asyncResult)
        {
            // An IAsyncResult of any other type throws InvalidCastException at the cast; a null
            // one passes the cast and then fails on GetCalleAsyncResultCarrier.
            WrappedMarshaller.CancelValidateProcessImage(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }

        public bool EndValidateProcessImage(IAsyncResult asyncResult)
        {
            return WrappedMarshaller.EndValidateProcessImage(((CallerAsyncResultCarrier)asyncResult).GetCalleAsyncResultCarrier());
        }
    }
}
