// ReSharper disable RedundantUsingDirective
using Fdt.Frame.Ui;
using Fdt.Dtm;

namespace Fdt.InteractionManagement.Interactors
{
    // ReSharper disable UnusedVariable
    /// <summary>
    /// UpdateProgress interactor.
    /// </summary>
    /// <seealso cref="Fdt.InteractionManagement.Interactors.Interactor{Fdt.Frame.Ui.IProgressUi}" />
    /// <seealso cref="Fdt.Frame.Ui.IProgressUi" />
    internal class ProgressUiInteractor
        : Interactor<Fdt.Frame.Ui.IProgressUi>, Fdt.Frame.Ui.IProgressUi
    {


        #region Public Methods

        /// <summary>
        /// Each call creates a fresh synchronous call interactor; nothing is cached between calls.
        /// </summary>
        public void UpdateProgress(ProgressInfo progressInfo)
        {
            var synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            // The progress info goes to the wrapped UpdateProgress through MethodCall rather than
            // being called directly.
            synchronousCallInteractor.MethodCall(
                WrappedObject.UpdateProgress, progressInfo);
        }

        /// <summary>
        /// Dispose is forwarded like any other interface method, so it is the wrapped object that
        /// gets disposed, not this interactor's own state.
        /// </summary>
        public void Dispose()
        {
            var synchronousCallInteractor = InfrastructureService.CreateSynchronousCallInteractor(this);

            synchronousCallInteractor.MethodCall(
                WrappedObject.Dispose);
        }


        #endregion

        #region Handling of event subscribers (intended to be overridden)

        #region Event Handling

        /// <summary>
        /// Empty overrides: no events are hooked on the wrapped progress UI.
        /// </summary>
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }

        #endregion

        #endregion
    }
}
