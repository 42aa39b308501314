/*
 * Picks the container subclass for a UI function by the runtime type of uiFunctionInfo, testing
 * for control, application and command function info in that order and building the first match
 * with the same arguments.
 */
using System;
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.ProxyHost;

namespace MelmeNix.Runtime.Fdt2Runtime.Project.Ui
{
    internal static class Fdt2UiContainerFactory
    {
        internal static Fdt2UiContainer CreateUiContainer(
            BaseAspects baseAspects,
            Fdt2DtmContainer dtmContainer,
            IEnvironmentGui environmentGui,
            DtmUiManifest uiManifest,
            UiFunctionInfo uiFunctionInfo,
            UiFunction uiFunction)
        {
            Fdt2UiContainer uiContainer = null;
            // The first matching test wins. Any other type, or a null uiFunctionInfo for which
            // every is test is false, ends in NotSupportedException instead of a null container.
            if (uiFunctionInfo is UiControlFunctionInfo)
                uiContainer = new Fdt2ControlUiContainer(baseAspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction);
            else if (uiFunctionInfo is UiAppFunctionInfo)
                uiContainer = new Fdt2AppUiContainer(baseAspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction);
            else if (uiFunctionInfo is UiCommandFunctionInfo)
                uiContainer = new Fdt2CommandUiContainer(baseAspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction);
            if (uiContainer == null) 
                throw new NotSupportedException("Unsupported UI function info type.");
            return uiContainer;
        }
    }
}
