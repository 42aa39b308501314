namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// COM ProgIds of FDT 1.2 DTMs.
    /// </summary>
    internal static class ProgIdHelper
    {
        /// <summary>
        /// The version-independent form of a ProgId ("Vendor.Dtm.3" gives "Vendor.Dtm"); a ProgId without a numeric
        /// version part stays as it is.
        /// </summary>
        public static string GetVersionIndependentProgId(string progId)
        {
            if (string.IsNullOrEmpty(progId))
            {
                return progId;
            }

            int lastDot = progId.LastIndexOf('.');
            int version;
            if (lastDot > 0 && int.TryParse(progId.Substring(lastDot + 1), out version))
            {
                return progId.Substring(0, lastDot);
            }

            return progId;
        }
    }
}
