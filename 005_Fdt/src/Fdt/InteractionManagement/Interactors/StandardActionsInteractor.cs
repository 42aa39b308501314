/*
 * Forwards IStandardActions to the wrapped object. The property read and the action call go
 * through logged interactors, and the wrapped object's StandardActionItemSetChanged event is
 * raised again to this object's own subscribers through an event interactor.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.Dtm.Ui;

namespace Fdt.InteractionManagement.Interactors
{
    /// <summary>
    /// Provides an interactor which interacts IStandardActions.
    /// </summary>
    internal class StandardActionsInteractor : Interactor<IStandardActions>, IStandardActions
    {
        public event StandardActionHandler StandardActionItemSetChanged;

        public FdtList<StandardActionItem> ActionItemSet
        {
            get
            {
                IPropertyInteractor propertyInteractor = InfrastructureService.CreatePropertyInteractor(this);
                return propertyInteractor.PropertyGet("ActionItemSet", () => WrappedObject.ActionItemSet);
            }
        }

        public void InvokeStandardAction(StandardActionId actionId)
        {
            ISynchronousCallInteractor synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);
            // The synchronous call interactor checks and logs actionId before the wrapped method
            // runs.
            synchronousCallInteractor.MethodCall<StandardActionId>(WrappedObject.InvokeStandardAction, actionId);
        }

        private void InvokeStandardActionItemSetChanged(FdtList<StandardActionItem> newActionItemSet)
        {
            IEventInteractor eventInteractor = InfrastructureService.CreateEventInteractor(this);
            // Passes this object's subscribers; with none subscribed, EventInvoke returns without
            // raising anything.
            eventInteractor.EventInvoke("StandardActionItemSetChanged", StandardActionItemSetChanged, newActionItemSet);
        }

        protected override void AddEventHandlers()
        {
            WrappedObject.StandardActionItemSetChanged += InvokeStandardActionItemSetChanged;
        }

        protected override void RemoveEventHandlers()
        {
            // Removes the same method group that AddEventHandlers attached, so the two must stay
            // paired.
            WrappedObject.StandardActionItemSetChanged -= InvokeStandardActionItemSetChanged;
        }
    }
}
