/*
 * Holds a command UiFunction for a DTM container, passing every construction argument to the
 * shared UI container base.
 */
using Fdt.Deployment;
using Fdt.Dtm.Functions;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime.Fdt2Runtime.Project.Ui
{
    /// <summary>
    /// Representation of a UiFunction container for the DTM container. Management of a command UiFunction.
    /// </summary>
    internal class Fdt2CommandUiContainer : Fdt2UiContainer
    {
        internal Fdt2CommandUiContainer(
            BaseAspects baseAspects,
            Fdt2DtmContainer dtmContainer,
            IEnvironmentGui environmentGui, 
            DtmUiManifest uiManifest, 
            UiFunctionInfo uiFunctionInfo,
            UiFunction uiFunction)
            : base(baseAspects, dtmContainer, environmentGui, uiManifest, uiFunctionInfo, uiFunction)
        {
        }

        /// <summary>
        /// Uses an as-cast, so this is null when the base's DtmUiFunction does not implement
        /// ICommandFunction.
        /// </summary>
        internal ICommandFunction CommandFunction
        {
            get { return this.DtmUiFunction as ICommandFunction; }
        }
    }
}
