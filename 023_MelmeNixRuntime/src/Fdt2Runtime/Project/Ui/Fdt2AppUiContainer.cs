using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.Fdt2Runtime.Project.Ui
{
    /// <summary>
    /// Representation of a UiFunction container for the DTM container. Management of an application UiFunction.
    /// </summary>
    internal class Fdt2AppUiContainer : Fdt2UiContainer
    {
        /// <summary>
        /// Adds nothing to the base container; it only fixes the container kind for application UI
        /// functions.
        /// </summary>
        internal Fdt2AppUiContainer(
            BaseAspects baseAspects,
            Fdt2DtmContainer dtmContainer, 
            IEnvironmentGui environmentGui, 
            DtmUiManifest uiManifest, 
            UiFunctionInfo uiFunctionInfo,
            UiFunction uiFunction)
            : base(baseAspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction)
        {
        }
    }
}
