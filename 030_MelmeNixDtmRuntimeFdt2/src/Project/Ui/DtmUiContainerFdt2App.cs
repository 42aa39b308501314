/*
 * A UI container that only forwards its constructor arguments, so it keeps the base behaviour of
 * reporting the UI as opened without showing any window.
 */
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui {
  internal class DtmUiContainerFdt2App : DtmUiContainerFdt2 {

    internal DtmUiContainerFdt2App(IBaseAspects aspects, IDtmContainerFdt2 dtmContainer,
      IEnvironmentGui environmentGui, DtmUiManifest uiManifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction) : base(aspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction) {
    }
  }
}
