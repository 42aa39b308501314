namespace MelmeNix.DtmRuntime.Fdt1.Project.Internal
{
    /// <summary>Names the FDT 1.2 DTM container logs and reports its data changes under.</summary>
    internal static class LogData
    {
        /// <summary>The FDT 1.2 call that reports changed parameters (for the log).</summary>
        internal const string Parameters = "IFdtContainer.OnParameterChanged";

        /// <summary>The data change category of a changed DTM tag.</summary>
        internal const string ParameterTag = MelmeNix.DtmRuntime.Data.ChangedDtmDataCategories.DtmTagChangedEvent;
    }
}
