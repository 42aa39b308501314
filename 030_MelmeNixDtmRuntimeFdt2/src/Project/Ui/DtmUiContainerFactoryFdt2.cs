/*
 * Chooses the UI container class for a DTM user interface function from the runtime type of its
 * function info. Control, app and command info each map to their own container, and all three are
 * built from the same arguments. Any other info type throws NotImplementedException.
 */
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using System;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui {
    internal static class DtmUiContainerFactoryFdt2 {
        internal static IDtmUiContainerFdt2 CreateUiContainer(
            IBaseAspects baseAspects,
            IDtmContainerFdt2 dtmContainer,
            IEnvironmentGui environmentGui,
            DtmUiManifest uiDescription,
            UiFunctionInfo functionInfo,
            UiFunction function) {

            IDtmUiContainerFdt2 container = null;

            if (functionInfo is UiControlFunctionInfo) {
                container = new DtmUiContainerFdt2Control(baseAspects, dtmContainer, environmentGui, uiDescription, functionInfo, function);
            } else if (functionInfo is UiAppFunctionInfo) {
                container = new DtmUiContainerFdt2App(baseAspects, dtmContainer, environmentGui, uiDescription, functionInfo, function);
            } else if (functionInfo is UiCommandFunctionInfo) {
                container = new DtmUiContainerFdt2Command(baseAspects, dtmContainer, environmentGui, uiDescription, functionInfo, function);
            }

            // A null function info also ends here, because no type test matches null.
            if (container == null) {
                throw new NotImplementedException();
            }

            return container;
        }
    }
}
