/*
 * Wraps a DTM proxy. Its identity, its type and each data or function facet it exposes are read
 * through property interactors, and disposal and role access run through synchronous call
 * interactors. Each property getter builds a fresh property interactor, names the property, and
 * passes a lambda that reads the wrapped proxy only when PropertyGet runs it. Dispose and
 * GetDtmProxyRoleAccess use MethodCall the same way the other interactors do, and no events are
 * relayed.
 */
using System;
using Fdt.Dtm;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Frame;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DtmProxyInteractor : Interactor<IDtmProxy>, IDtmProxy, IDisposable
    {
        #region Properties

        /// <summary>
        /// These are read-only identity values. The tag and the GUI label come from the wrapped
        /// proxy on every read, with nothing cached here.
        /// </summary>
        public Guid DtmSystemTag
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmSystemTag", () => this.WrappedObject.DtmSystemTag);
            }
        }

        public string DtmSystemGuiLabel
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmSystemGuiLabel", () => this.WrappedObject.DtmSystemGuiLabel);
            }
        }

        public TypeInfo DtmType
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DtmType", () => this.WrappedObject.DtmType);
            }
        }

        /// <summary>
        /// The data facets from here down share one pattern. The name string passed to PropertyGet
        /// must match the property it belongs to, since it is the only name the interactor
        /// receives.
        /// </summary>
        public IInstanceData InstanceData
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("InstanceData", () => this.WrappedObject.InstanceData);
            }
        }

        public IDeviceData DeviceData
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("DeviceData", () => this.WrappedObject.DeviceData);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("NetworkData", () => this.WrappedObject.NetworkData);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ProcessData", () => this.WrappedObject.ProcessData);
            }
        }

        public IHardwareInformation HardwareInformation
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("HardwareInformation", () => this.WrappedObject.HardwareInformation);
            }
        }

        public IComparison Comparison
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Comparison", () => this.WrappedObject.Comparison);
            }
        }

        public IReporting Reporting
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Reporting", () => this.WrappedObject.Reporting);
            }
        }

        public IPorts Ports
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Ports", () => this.WrappedObject.Ports);
            }
        }

        /// <summary>
        /// The result is held in a local before being returned, but is otherwise handled exactly
        /// like the other facets.
        /// </summary>
        public IDtmMessaging DtmMessaging
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                IDtmMessaging dtmMessagingProxy = propertyInteractor.PropertyGet("DtmMessaging", () => this.WrappedObject.DtmMessaging);
                return dtmMessagingProxy;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// The cast to IDisposable is evaluated when the delegate is built, before MethodCall runs.
        /// A wrapped object that does not implement IDisposable therefore throws
        /// InvalidCastException here.
        /// </summary>
        public void Dispose()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(((IDisposable)this.WrappedObject).Dispose);
        }

        /// <summary>
        /// roleId is forwarded unchanged, and the role access object comes back through MethodCall.
        /// </summary>
        public IDtmProxyRoleAccess GetDtmProxyRoleAccess(Guid roleId)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.GetDtmProxyRoleAccess, roleId);
        }

        #endregion

        #region Event Methods

        /// <summary>
        /// Left empty because this wrapper declares no events to relay.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion

    }
}
