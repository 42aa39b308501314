/*
 * Gives the IInstanceCustomConfiguration interactor its event-handler overrides. Both are empty
 * because it subscribes to nothing on the wrapped object. InteractorFactory creates it for that
 * interface.
 */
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
    internal partial class InstanceCustomConfigurationInteractor : Interactor<IInstanceCustomConfiguration>, IInstanceCustomConfiguration
    {
        protected override void AddEventHandlers()
        {
        }

        protected override void RemoveEventHandlers()
        {
        }
    }
}
