/*
 * A UI container that keeps the base lifecycle unchanged and exposes the loaded UI function proxy
 * as a command function.
 */
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui {
  internal class DtmUiContainerFdt2Command : DtmUiContainerFdt2 {

    internal DtmUiContainerFdt2Command(IBaseAspects aspects, IDtmContainerFdt2 dtmContainer,
      IEnvironmentGui environmentGui, DtmUiManifest uiManifest, UiFunctionInfo uiFunctionInfo, UiFunction uiFunction) : base(aspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction) {
    }

    /// <summary>
    /// Null when no proxy is loaded or when the proxy does not implement ICommandFunction.
    /// </summary>
    internal ICommandFunction CommandFunction {
      get {
        return DtmUiFunction as ICommandFunction;
      }
    }
  }
}
