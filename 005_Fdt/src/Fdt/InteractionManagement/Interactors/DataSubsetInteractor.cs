/*
 * Wraps a single data subset so that reading its key and descriptor, changing the descriptor, and
 * reading and writing its byte data all pass through interactors from InfrastructureService.
 * Properties use a property interactor given the property's name, and methods use a synchronous
 * call interactor. A new interactor is created on every access.
 */
using Fdt.Frame.Storage;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DataSubsetInteractor : Interactor<IDataSubset>, IDataSubset
    {

        #region Properties

        public string Key
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                // The name string must match the property, since it is the only name the
                // interactor receives. The lambda defers the actual read until PropertyGet runs
                // it.
                return propertyInteractor.PropertyGet("Key", () => this.WrappedObject.Key);
            }
        }

        public string Descriptor
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("Descriptor", () => this.WrappedObject.Descriptor);
            }
            set
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                // The setter lambda receives the value from PropertySet, so the wrapped Descriptor
                // changes only when the interactor invokes it.
                propertyInteractor.PropertySet("Descriptor", newValue => this.WrappedObject.Descriptor = newValue, value);
            }
        }

        #endregion

        #region Methods

        public byte[] ReadData()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.ReadData);
        }

        /// <summary>
        /// WriteData returns nothing, so MethodCall is used here only for its effect on the wrapped
        /// subset.
        /// </summary>
        public void WriteData(byte[] data)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(this.WrappedObject.WriteData, data);
        }

        #endregion

        #region Event Methods

        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion

    }
}
