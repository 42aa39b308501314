/*
 * Creates the host window for a UI function through the environment GUI. Modal functions open as a
 * dialog, and others open as a window identified by the DTM system tag and the function id. A null
 * environment window means the frame refused, and it is turned into
 * FrameRefuseOpenWindowException, which DtmUiContainerFdt2Control.ShowUi handles by closing the
 * UI.
 */
using System;
using Fdt.ClrExtension;
using Fdt.Dtm.Ui;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Utilities;
using System.Globalization;

namespace MelmeNix.DtmRuntime.Fdt2.Project.Ui {
  internal class LocalUiHost : IUiHost {

    private IEnvironment environment;

    public LocalUiHost(IEnvironment environment) {
      SetEnvironment(environment);
    }

    public IEnvironment Environment {
      get {
        return environment;
      }
    }

    private void SetEnvironment(IEnvironment value) {
      environment = value;
    }

    public IUiHostWindow CreateWindow(HostWindowConfiguration configuration, IUiStatusFacade uiStatusFacade, IStandardActions standardActions, IApplicationSpecificActions applicationSpecificActions) {
      if (configuration == null) {
        throw new ArgumentNullException("configuration");
      }
      LocalUiHostWindow hostWindow = new LocalUiHostWindow(uiStatusFacade, standardActions, applicationSpecificActions);
      Fdt.Dtm.Functions.UiFunction uiFunction = configuration.UiFunction;
      String label = uiFunction.Label;
      // The function counts as an application when it has an ApplicationId whose string form
      // equals its label, compared case-insensitively with the invariant culture.
      Boolean isApplication = uiFunction.ApplicationId.HasValue && String.Compare(label, uiFunction.ApplicationId.ToString(), true, CultureInfo.InvariantCulture) == 0;
      IEnvironmentWindow environmentWindow;
      if (configuration.IsModal) {
        environmentWindow = Environment.EnvironmentGui.OpenDialog(GuidConverter.GuidToString(configuration.DtmSystemTag), label, isApplication, true, hostWindow);
      } else {
        environmentWindow = Environment.EnvironmentGui.OpenWindow(GuidConverter.GuidToString(configuration.DtmSystemTag), label, uiFunction.FunctionId.ToString(CultureInfo.InvariantCulture), false, false, isApplication, true, hostWindow);
      }
      if (environmentWindow == null) {
        throw new FrameRefuseOpenWindowException();
      }
      // The wrapper is bound to the environment window only after one has been returned.
      hostWindow.Initialize(environmentWindow);
      return hostWindow;
    }


  }
}
