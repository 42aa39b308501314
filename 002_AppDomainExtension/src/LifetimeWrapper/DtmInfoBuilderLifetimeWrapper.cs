/*
 * Presents a DtmInfoBuilderProxy as an IDtmInfoBuilder, forwarding initialization, DTM info,
 * supported-type, device-ident and icon or bitmap queries unchanged to Proxy. StaticFunctions is
 * the only member that translates its result: it wraps the returned object in its own lifetime
 * wrapper. The caller therefore receives an IStaticFunctionInformation with the same lifetime
 * handling. This wrapper imposes no order between Init, the queries and Dispose; each is passed
 * through as called.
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
    /// Hands out an object's IDtmInfoBuilder in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DtmInfoBuilderLifetimeWrapper : LifetimeWrapperBase<DtmInfoBuilderProxy>, IDtmInfoBuilder
    {
        internal DtmInfoBuilderLifetimeWrapper(DtmInfoBuilderProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// A null from the proxy comes back as null. Any other value must be a
        /// StaticFunctionInformationProxy, or the cast throws InvalidCastException. A new wrapper
        /// is built on every read, so two reads yield different wrapper objects.
        /// </summary>
        public IStaticFunctionInformation StaticFunctions
        {
            get
            {
                var value = Proxy.StaticFunctions;
                return value == null ? null : new StaticFunctionInformationLifetimeWrapper((StaticFunctionInformationProxy)value);
            }
        }

        /// <summary>
        /// Root path, init data and trace are passed to the proxy as given, with no checks here.
        /// </summary>
        public void Init(string dtmRootPath, string dtmInitData, ITrace trace)
        {
            Proxy.Init(dtmRootPath, dtmInitData, trace);
        }

        public DtmInfo GetDtmInfo()
        {
            return Proxy.GetDtmInfo();
        }

        /// <summary>
        /// The IAsyncResult from the proxy must be handed back to EndGetSupportedTypes to collect
        /// the type list.
        /// </summary>
        public IAsyncResult BeginGetSupportedTypes(ProgressCallback progress, AsyncCallback callback, object asyncState)
        {
            return Proxy.BeginGetSupportedTypes(progress, callback, asyncState);
        }

        public FdtList<TypeInfo> EndGetSupportedTypes(IAsyncResult asyncResult)
        {
            return Proxy.EndGetSupportedTypes(asyncResult);
        }

        public FdtList<DeviceIdentInfo> GetDeviceIdentInfo(Guid typeId, BusCategory busCategory)
        {
            return Proxy.GetDeviceIdentInfo(typeId, busCategory);
        }

        public Icon GetFdtIcon(string id)
        {
            return Proxy.GetFdtIcon(id);
        }

        public Bitmap GetFdtBitmap(string id)
        {
            return Proxy.GetFdtBitmap(id);
        }

        /// <summary>
        /// Only the proxy is disposed; nothing here blocks later calls, which are still forwarded
        /// to it.
        /// </summary>
        public void Dispose()
        {
            Proxy.Dispose();
        }
    }
}
