/*
 * Extends the control-function wrapper with the non-modal UI members. Each event's add and remove
 * go straight to the proxy, so handlers are stored there and not in this object. The state
 * properties are read from the proxy on every access. The two action properties are the exception:
 * each turns the proxy's result into a fresh lifetime wrapper, or null.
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
    /// Hands out an object's IDtmUiFunctionNonModal in another application domain; releases the proxy when it is collected.
    /// </summary>
    internal class DtmUiFunctionNonModalLifetimeWrapper : DtmUiControlFunctionLifetimeWrapper, IDtmUiFunctionNonModal
    {
        /// <summary>
        /// Every member casts Proxy to DtmUiFunctionNonModalProxy and relies on receiving this type
        /// here. Passing it up satisfies the control-function constructor.
        /// </summary>
        internal DtmUiFunctionNonModalLifetimeWrapper(DtmUiFunctionNonModalProxy proxy)
            : base(proxy)
        {
        }

        /// <summary>
        /// The subscription is held by the proxy, so removing a handler needs the same delegate
        /// that was added. The wrapper keeps no list to check against, and the other two events
        /// below work the same way.
        /// </summary>
        public event DataSourceChangedHandler DataSourceChanged
        {
            add
            {
                ((DtmUiFunctionNonModalProxy)Proxy).DataSourceChanged += value;
            }
            remove
            {
                ((DtmUiFunctionNonModalProxy)Proxy).DataSourceChanged -= value;
            }
        }

        public event ParametersSummaryStateChangedHandler ParametersSummaryStateChanged
        {
            add
            {
                ((DtmUiFunctionNonModalProxy)Proxy).ParametersSummaryStateChanged += value;
            }
            remove
            {
                ((DtmUiFunctionNonModalProxy)Proxy).ParametersSummaryStateChanged -= value;
            }
        }

        public event ServiceModeActiveChangedHandler ServiceModeActiveChanged
        {
            add
            {
                ((DtmUiFunctionNonModalProxy)Proxy).ServiceModeActiveChanged += value;
            }
            remove
            {
                ((DtmUiFunctionNonModalProxy)Proxy).ServiceModeActiveChanged -= value;
            }
        }

        /// <summary>
        /// OperationMode, CurrentParameterSummaryState and CurrentDataSource are fetched again on
        /// each read and never cached.
        /// </summary>
        public UiOperationMode OperationMode
        {
            get
            {
                return ((DtmUiFunctionNonModalProxy)Proxy).OperationMode;
            }
        }

        public ParametersSummaryState CurrentParameterSummaryState
        {
            get
            {
                return ((DtmUiFunctionNonModalProxy)Proxy).CurrentParameterSummaryState;
            }
        }

        public DataSource CurrentDataSource
        {
            get
            {
                return ((DtmUiFunctionNonModalProxy)Proxy).CurrentDataSource;
            }
        }

        public IApplicationSpecificActions CustomActions
        {
            get
            {
                var value = ((DtmUiFunctionNonModalProxy)Proxy).CustomActions;
                // A null result stays null. Otherwise each read makes a new wrapper, so two reads
                // give two distinct objects. The cast throws InvalidCastException if the value is
                // not an ApplicationSpecificActionsProxy.
                return value == null ? null : new ApplicationSpecificActionsLifetimeWrapper((ApplicationSpecificActionsProxy)value);
            }
        }

        public IStandardActions StandardActions
        {
            get
            {
                var value = ((DtmUiFunctionNonModalProxy)Proxy).StandardActions;
                // This uses the same wrapping as CustomActions, with StandardActionsProxy as the
                // cast target.
                return value == null ? null : new StandardActionsLifetimeWrapper((StandardActionsProxy)value);
            }
        }
    }
}
