namespace MelmeNix.DtmRuntime.Fdt3
{
    /// <summary>
    /// Ids of the data changes an FDT 3 DTM container reports to the other users of its data.
    /// </summary>
    internal static class TransactionRequestId
    {
        /// <summary>The tag of the DTM changed.</summary>
        public const string DTMTag = MelmeNix.DtmRuntime.Data.ChangedDtmDataCategories.DtmTagChangedEvent;
    }
}
