/*
 * Exposes a local IDtmInfoBuilder to another application domain. An incoming trace object is
 * wrapped in a TraceProxy inside a TraceLifetimeWrapper before it reaches the real builder. Static
 * function information leaves as a new StaticFunctionInformationMarshaller, and data results such
 * as DtmInfo, type lists, ident info, icons and bitmaps are packed by ParameterCarrierFactory. The
 * supported-types query uses the begin/end carrier pattern, and Dispose is forwarded to the real
 * builder.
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
using AppDomainExtension.LifetimeWrapper;
using AppDomainExtension.Marshaller;

namespace AppDomainExtension
{
    /// <summary>
    /// Offers an object's IDtmInfoBuilder across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmInfoBuilderMarshaller : MarshallerBase<IDtmInfoBuilder>, IDtmInfoBuilderRemoteable
    {
        internal DtmInfoBuilderMarshaller(IDtmInfoBuilder realObject)
            : base(realObject)
        {
        }

        public IStaticFunctionInformationRemoteable StaticFunctions
        {
            get
            {
                var value = RealObject.StaticFunctions;
                // A new marshaller is created on every read; a null from the real builder stays
                // null.
                return value == null ? null : new StaticFunctionInformationMarshaller(value);
            }
        }

        public void Init(string dtmRootPath, string dtmInitData, ITraceRemoteable trace)
        {
            // A null trace is passed as null; otherwise the remote trace is reached through the
            // proxy, with the lifetime wrapper outermost. The root path and init data strings pass
            // through unchanged.
            RealObject.Init(dtmRootPath, dtmInitData, trace == null ? null : new TraceLifetimeWrapper(new TraceProxy(trace)));
        }

        public ParameterCarrier<DtmInfo> GetDtmInfo()
        {
            var result = RealObject.GetDtmInfo();
            // The DtmInfo is fetched on each call and packed fresh; nothing is cached.
            return ParameterCarrierFactory.Create(result);
        }

        public CalleAsyncResultCarrier BeginGetSupportedTypes(CallerFdtProgressCallbackHolder progress, CallerAsyncCallbackHolder callback)
        {
            var asyncCallback = new CalleAsyncCallbackHolder(callback);
            // The progress holder is optional; the carrier is returned only after the callback
            // holder has been marked ready.
            var asyncResult = RealObject.BeginGetSupportedTypes(progress == null ? null : new CalleFdtProgressCallbackHolder(progress).GetProgressCallback(), asyncCallback.GetAsyncCallback(), null);
            var carrier = AddAsyncResult(asyncResult);
            asyncCallback.SetReady();
            return carrier;
        }

        public ParameterCarrier<FdtList<TypeInfo>> EndGetSupportedTypes(CalleAsyncResultCarrier asyncResult)
        {
            // The carrier is resolved with true before the real End call; the type list comes back
            // in a ParameterCarrier.
            var result = RealObject.EndGetSupportedTypes(GetAsyncResult(asyncResult, true));
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<FdtList<DeviceIdentInfo>> GetDeviceIdentInfo(Guid typeId, ParameterCarrier<BusCategory> busCategory)
        {
            // The bus category is unpacked from its carrier, a null carrier giving a null
            // category; the type id passes directly as a Guid.
            var result = RealObject.GetDeviceIdentInfo(typeId, busCategory == null ? null : busCategory.Get());
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<Icon> GetFdtIcon(string id)
        {
            var result = RealObject.GetFdtIcon(id);
            // The icon is looked up by id on the real builder and sent back in a ParameterCarrier.
            return ParameterCarrierFactory.Create(result);
        }

        public ParameterCarrier<Bitmap> GetFdtBitmap(string id)
        {
            var result = RealObject.GetFdtBitmap(id);
            // Same as GetFdtIcon, for a bitmap.
            return ParameterCarrierFactory.Create(result);
        }

        public void Dispose()
        {
            // Disposes the real builder itself, not only this marshaller; later calls through this
            // marshaller reach the disposed object.
            RealObject.Dispose();
        }
    }
}
