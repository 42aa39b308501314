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
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
