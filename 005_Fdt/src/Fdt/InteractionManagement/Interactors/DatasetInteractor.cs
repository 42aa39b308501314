/*
 * Wraps a dataset that carries bulk and instance data dictionaries, a format id and a transaction
 * lifecycle. Each property goes through a property interactor and each transaction call through a
 * synchronous call interactor. It also relays the wrapped dataset's three transaction events:
 * AddEventHandlers hooks private handlers onto the wrapped object, and each handler raises this
 * class's own event through an event interactor. RemoveEventHandlers detaches the same handlers,
 * so the two overrides must stay in step.
 */
using System;
using System.Diagnostics;
using Fdt.Frame.Storage;
using Fdt.InteractionManagement.Interactors.MethodInteractors;

namespace Fdt.InteractionManagement.Interactors
{
    internal class DatasetInteractor : Interactor<IDataset>, IDataset
    {
        #region Events

        /// <summary>
        /// These events are raised only from the Invoke methods below. Subscribers attach here
        /// rather than to the wrapped dataset.
        /// </summary>
        public event TransactionClosedEventHandler TransactionClosed;
        public event TransactionCommittedEventHandler TransactionCommitted;
        public event TransactionStartedEventHandler TransactionStarted;

        #endregion

        #region Properties

        /// <summary>
        /// Returns what PropertyGet gives back for the wrapped BulkData; InstanceData below follows
        /// the same path.
        /// </summary>
        public IDataSubsetDictionary BulkData
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("BulkData", () => this.WrappedObject.BulkData);
            }
        }

        public Guid FormatId
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("FormatId", () => this.WrappedObject.FormatId);
            }
            set
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                propertyInteractor.PropertySet("FormatId", newValue => this.WrappedObject.FormatId = newValue, value);
            }
        }

        public IDataSubsetDictionary InstanceData
        {
            get
            {
                IPropertyInteractor propertyInteractor = this.InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("InstanceData", () => this.WrappedObject.InstanceData);
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// commitData is passed unchanged to the wrapped CloseTransaction.
        /// </summary>
        public void CloseTransaction(bool commitData)
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(this.WrappedObject.CloseTransaction, commitData);
        }

        public void CommitTransaction()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            synchronousCallInteractor.MethodCall(this.WrappedObject.CommitTransaction);
        }

        /// <summary>
        /// The LockResult comes straight back from the wrapped StartTransaction through MethodCall.
        /// </summary>
        public LockResult StartTransaction()
        {
            ISynchronousCallInteractor synchronousCallInteractor = this.InfrastructureService.CreateSynchronousCallInteractor(this);
            return synchronousCallInteractor.MethodCall(this.WrappedObject.StartTransaction);
        }

        #endregion

        #region Event Methods

        protected override void AddEventHandlers()
        {
            this.WrappedObject.TransactionClosed += this.InvokeTransactionClosed;
            this.WrappedObject.TransactionCommitted += this.InvokeTransactionCommitted;
            this.WrappedObject.TransactionStarted += this.InvokeTransactionStarted;
        }

        /// <summary>
        /// Removing with the same method groups works because delegates built from the same method
        /// on the same instance compare equal. Each -= therefore undoes the matching += above.
        /// </summary>
        protected override void RemoveEventHandlers()
        {
            this.WrappedObject.TransactionClosed -= this.InvokeTransactionClosed;
            this.WrappedObject.TransactionCommitted -= this.InvokeTransactionCommitted;
            this.WrappedObject.TransactionStarted -= this.InvokeTransactionStarted;
        }

        /// <summary>
        /// The event field is read at call time and passed as is, and is null when nobody has
        /// subscribed. The name string must match the event it belongs to.
        /// </summary>
        private void InvokeTransactionClosed()
        {
            IEventInteractor eventInteractor = this.InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("TransactionClosed", this.TransactionClosed);
        }

        /// <summary>
        /// The list of changed subsets from the wrapped event is forwarded unchanged as the event
        /// argument.
        /// </summary>
        private void InvokeTransactionCommitted(FdtList<DataSubsetInfo> subsetsChanged)
        {
            IEventInteractor eventInteractor = this.InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("TransactionCommitted", this.TransactionCommitted, subsetsChanged);
        }

        private void InvokeTransactionStarted()
        {
            IEventInteractor eventInteractor = this.InfrastructureService.CreateEventInteractor(this);
            eventInteractor.EventInvoke("TransactionStarted", this.TransactionStarted);
        }

        #endregion
    }
}
