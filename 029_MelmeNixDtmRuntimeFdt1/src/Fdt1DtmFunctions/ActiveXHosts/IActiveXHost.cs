using System;

namespace MelmeNix.DtmRuntime.Fdt1.Fdt1DtmFunctions.ActiveXHosts
{
    /// <summary>
    /// Management interface of DTM container to access displayable DTM components.
    /// <para>
    /// Note that this interface is only relevant for FDT 1.x access.
    /// </para>
    /// </summary>
    internal interface IActiveXHost : IDisposable
    {
        /// <summary>
        /// Passing runLicensedControl selects whether the control is created as a licensed control.
        /// </summary>
        object LoadActiveXControl(string progId, bool runLicensedControl);
    }
}
