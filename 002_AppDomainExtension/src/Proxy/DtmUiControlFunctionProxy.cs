/*
 * Adds control creation to the UI function proxy. The base class handles init, close and
 * disconnect, and this class forwards CreateControl and ControlLoaded to the same marshaller, cast
 * to its control-function interface. The modal and non-modal proxies derive from it.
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
    /// Stands for an object's IDtmUiControlFunction in another application domain and calls it through its marshaller.
    /// </summary>
    internal class DtmUiControlFunctionProxy : DtmUiFunctionProxy, IDtmUiControlFunction
    {
        /// <summary>
        /// Taking an IDtmUiControlFunctionRemoteable here is what makes every cast of the
        /// base-typed WrappedMarshaller in this class and its subclasses succeed.
        /// </summary>
        internal DtmUiControlFunctionProxy(IDtmUiControlFunctionRemoteable marshaller)
            : base(marshaller)
        {
        }

        public object CreateControl()
        {
            // The control object is returned exactly as the marshaller gives it, with no wrapping
            // or null check.
            return ((IDtmUiControlFunctionRemoteable)WrappedMarshaller).CreateControl();
        }

        public void ControlLoaded()
        {
            ((IDtmUiControlFunctionRemoteable)WrappedMarshaller).ControlLoaded();
        }
    }
}
