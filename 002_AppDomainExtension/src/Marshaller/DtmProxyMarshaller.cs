/*
 * Lets another application domain use an IDtmProxy object by forwarding each member to the wrapped
 * real object. Guid and string values are returned as they are, and the type info goes out in a
 * parameter carrier. Each sub-object the proxy offers is wrapped in its own marshaller: instance,
 * device, network and process data, hardware information, comparison, reporting, ports and
 * messaging. Role-specific access is looked up per role id and wrapped in the same way.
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
    /// Offers an object's IDtmProxy across the application domain boundary; it lives in the domain of the object.
    /// </summary>
    internal class DtmProxyMarshaller : MarshallerBase<IDtmProxy>, IDtmProxyRemoteable
    {
        internal DtmProxyMarshaller(IDtmProxy realObject)
            : base(realObject)
        {
        }

        /// <summary>
        /// Guid is a value type and is returned directly without a carrier, as is the GUI label
        /// string below.
        /// </summary>
        public Guid DtmSystemTag
        {
            get
            {
                return RealObject.DtmSystemTag;
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                return RealObject.DtmSystemGuiLabel;
            }
        }

        /// <summary>
        /// The type info is read again on each access and wrapped by ParameterCarrierFactory to
        /// cross the boundary.
        /// </summary>
        public ParameterCarrier<TypeInfo> DtmType
        {
            get
            {
                var value = RealObject.DtmType;
                return ParameterCarrierFactory.Create(value);
            }
        }

        /// <summary>
        /// Each read asks the real proxy again and builds a new InstanceDataMarshaller, so two
        /// reads give two distinct marshallers. A null sub-object is returned as null instead of
        /// being wrapped. Every sub-object property below follows the same rule.
        /// </summary>
        public IInstanceDataRemoteable InstanceData
        {
            get
            {
                var value = RealObject.InstanceData;
                return value == null ? null : new InstanceDataMarshaller(value);
            }
        }

        public IDeviceDataRemoteable DeviceData
        {
            get
            {
                var value = RealObject.DeviceData;
                return value == null ? null : new DeviceDataMarshaller(value);
            }
        }

        public INetworkDataRemoteable NetworkData
        {
            get
            {
                var value = RealObject.NetworkData;
                return value == null ? null : new NetworkDataMarshaller(value);
            }
        }

        public IProcessDataRemoteable ProcessData
        {
            get
            {
                var value = RealObject.ProcessData;
                return value == null ? null : new ProcessDataMarshaller(value);
            }
        }

        public IHardwareInformationRemoteable HardwareInformation
        {
            get
            {
                var value = RealObject.HardwareInformation;
                return value == null ? null : new HardwareInformationMarshaller(value);
            }
        }

        public IComparisonRemoteable Comparison
        {
            get
            {
                var value = RealObject.Comparison;
                return value == null ? null : new ComparisonMarshaller(value);
            }
        }

        public IReportingRemoteable Reporting
        {
            get
            {
                var value = RealObject.Reporting;
                return value == null ? null : new ReportingMarshaller(value);
            }
        }

        public IPortsRemoteable Ports
        {
            get
            {
                var value = RealObject.Ports;
                return value == null ? null : new PortsMarshaller(value);
            }
        }

        public IDtmMessagingRemoteable DtmMessaging
        {
            get
            {
                var value = RealObject.DtmMessaging;
                return value == null ? null : new DtmMessagingMarshaller(value);
            }
        }

        /// <summary>
        /// Looks up the role access for roleId on the real proxy and wraps it. If the proxy has
        /// none for that role, the caller gets null.
        /// </summary>
        public IDtmProxyRoleAccessRemoteable GetDtmProxyRoleAccess(Guid roleId)
        {
            var result = RealObject.GetDtmProxyRoleAccess(roleId);
            return result == null ? null : new DtmProxyRoleAccessMarshaller(result);
        }

        /// <summary>
        /// Disposal goes to the real proxy itself, not only to this marshaller.
        /// </summary>
        public void Dispose()
        {
            RealObject.Dispose();
        }
    }
}
