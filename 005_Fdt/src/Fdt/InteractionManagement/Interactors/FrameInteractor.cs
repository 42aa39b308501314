/*
 * Exposes an IFrame by handing each property read to the object in WrappedObject through a
 * property interactor. For every property, the getter creates a fresh IPropertyInteractor from
 * InfrastructureService and passes it the property's name together with a lambda that reads the
 * same property from WrappedObject; the getter returns whatever PropertyGet returns. Nothing is
 * cached, so every read builds a new interactor and goes through PropertyGet again. The event
 * handler hooks are empty, so this wrapper attaches nothing to the wrapped frame.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Frame;
using Fdt.Frame.Ui;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IFrame.
    /// </summary>
    internal class FrameInteractor : Interactor<IFrame>, IFrame
    {
        public IFrameUi FrameUi
        {
            get
            {
                // The string names the property for PropertyGet, while the lambda delays reading
                // WrappedObject.FrameUi until PropertyGet invokes it; the other getters follow
                // this same pattern with their own name and property.
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("FrameUi", () => WrappedObject.FrameUi);
            }
        }

        public ITopology Topology
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Topology", () => WrappedObject.Topology);
            }
        }

        public ITrace Trace
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Trace", () => WrappedObject.Trace);
            }
        }

        public IAuditTrail AuditTrail
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("AuditTrail", () => WrappedObject.AuditTrail);
            }
        }

        public IProcessImageValidation ProcessImageValidation
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ProcessImageValidation", () => WrappedObject.ProcessImageValidation);
            }
        }

        public IPhysicalTopology PhysicalTopology
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("PhysicalTopology", () => WrappedObject.PhysicalTopology);
            }
        }

        public Version FdtVersion
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("FdtVersion", () => WrappedObject.FdtVersion);
            }
        }

        /// <summary>
        /// Both hooks are empty: no handlers are attached to the wrapped frame, so
        /// RemoveEventHandlers has nothing to detach.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
