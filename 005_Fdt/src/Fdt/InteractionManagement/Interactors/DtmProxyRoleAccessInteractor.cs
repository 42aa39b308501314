/*
 * Wraps an IDtmProxyRoleAccess object and exposes the same interface again. Each property getter
 * and Dispose go through an interactor obtained from InfrastructureService rather than touching
 * WrappedObject directly. On every read, a getter builds a new property interactor and hands it
 * the property name and a lambda that reads the wrapped property; the value returned is whatever
 * PropertyGet returns. Dispose runs through a synchronous call interactor. No event handlers are
 * attached, so the add and remove overrides are empty.
 */
using System;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using Fdt.Dtm;
using Fdt.Dtm.AccessControl;
using Fdt.Dtm.Channels;
using Fdt.Dtm.DataAccess;
using Fdt.Dtm.Functions;
using Fdt.Dtm.IO;
using Fdt.Dtm.Network;
using Fdt.Dtm.ProcessImage;
using Fdt.Dtm.Ui;
using Fdt.Frame;
using Fdt.Frame.Storage;
using Fdt.Frame.Ui;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Utilities;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DtmProxyRoleAccessInteractor : Interactor<IDtmProxyRoleAccess>, IDtmProxyRoleAccess
    {
        public IDeviceData DeviceData
        {
            get
            {
                // Nothing is cached in a field; the interactor is requested anew on each read. The
                // name passed below is a plain literal and does not follow a rename of the
                // property.
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("DeviceData", () => WrappedObject.DeviceData);
            }
        }

        public IInstanceData InstanceData
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("InstanceData", () => WrappedObject.InstanceData);
            }
        }

        public INetworkData NetworkData
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("NetworkData", () => WrappedObject.NetworkData);
            }
        }

        public IProcessData ProcessData
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("ProcessData", () => WrappedObject.ProcessData);
            }
        }

        public IComparison Comparison
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("Comparison", () => WrappedObject.Comparison);
            }
        }

        public IReporting Reporting
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("Reporting", () => WrappedObject.Reporting);
            }
        }

        public void Dispose()
        {
            ISynchronousCallInteractor methodInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            // The cast happens while the delegate is built, before MethodCall runs. A wrapped
            // object without IDisposable therefore throws InvalidCastException here rather than
            // inside the interactor.
            methodInteractor.MethodCall(((IDisposable)WrappedObject).Dispose);
        }

        /// <summary>
        /// Empty: this interactor subscribes to nothing on the wrapped object, so
        /// RemoveEventHandlers has nothing to undo either.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
