/*
 * Lets another application domain use a UI function that creates a control. It extends the generic
 * UI function marshaller with two calls that forward to the real object.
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
    /// Offers an object's IDtmUiControlFunction across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmUiControlFunctionMarshaller : DtmUiFunctionMarshaller, IDtmUiControlFunctionRemoteable
    {
        /// <summary>
        /// Only an IDtmUiControlFunction is accepted, and it goes to the base as the real object;
        /// the casts in the methods below rely on this.
        /// </summary>
        internal DtmUiControlFunctionMarshaller(IDtmUiControlFunction realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// The control comes back typed as object and is returned as the real function gives it,
        /// without a carrier.
        /// </summary>
        public object CreateControl()
        {
            return ((IDtmUiControlFunction)RealObject).CreateControl();
        }

        /// <summary>
        /// Like CreateControl, it casts RealObject back to the control-function interface because
        /// the base class is typed to IDtmUiFunction.
        /// </summary>
        public void ControlLoaded()
        {
            ((IDtmUiControlFunction)RealObject).ControlLoaded();
        }
    }
}
