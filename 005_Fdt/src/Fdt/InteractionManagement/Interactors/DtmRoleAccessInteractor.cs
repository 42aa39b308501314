/*
 * Forwards the IDtmRoleAccess interface to a wrapped object through interactors from
 * InfrastructureService. It carries the same six data getters and Dispose as
 * DtmProxyRoleAccessInteractor and adds Functions and CommandFunction. Every getter requests a new
 * property interactor, passes it the property's name and a lambda over WrappedObject, and returns
 * PropertyGet's result. Dispose goes through a synchronous call interactor. No events are
 * forwarded, so the handler overrides stay empty.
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
    internal class DtmRoleAccessInteractor : Interactor<IDtmRoleAccess>, IDtmRoleAccess
    {
        public IDeviceData DeviceData
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                // The name is a plain string, so renaming the property leaves it unchanged. The
                // lambda, not the string, decides which wrapped member is read.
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

        /// <summary>
        /// Functions and CommandFunction are the two members this interactor has beyond the proxy
        /// variant; they follow the same per-read interactor pattern.
        /// </summary>
        public IFunction Functions
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("Functions", () => WrappedObject.Functions);
            }
        }

        public ICommandFunction CommandFunction
        {
            get
            {
                IPropertyInteractor methodInteractor = InfrastructureService.CreatePropertyInteractor(this);

                return methodInteractor.PropertyGet("CommandFunction", () => WrappedObject.CommandFunction);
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

            // WrappedObject is cast to IDisposable when the delegate is created, before MethodCall
            // runs. A failing cast therefore surfaces as InvalidCastException outside the
            // interactor.
            methodInteractor.MethodCall(((IDisposable)WrappedObject).Dispose);
        }

        /// <summary>
        /// Empty: nothing is subscribed on the wrapped object, so RemoveEventHandlers has nothing
        /// to remove.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
