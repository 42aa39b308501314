using System;
using Fdt.Fits;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// A window of the caller that hosts the web user interfaces of FDT 3 DTMs: it is handed the web UI package and
    /// its start page and answers with the host that runs them.
    /// </summary>
    public interface IEnvironmentDtmUiHostFdt3
    {
        IDtmWebUiHost AddWebUi(string webUiPackagePath, string startPage, string dtmId, Guid deviceTypeId);
    }
}
