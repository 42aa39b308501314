namespace QuaneVel {
    internal static class PWVersion {
        /// <summary>
        /// Four-part version string; keep it parseable as System.Version.
        /// </summary>
        public const string CVERSION = "5.0.4.20";
        public const string CCOMPANY = "QuaneVel Consortium e.V.";
        public const string CPRODUCT = "QuaneVel 5.0";
        public const string CCOPYRIGHT = "Copyright © QuaneVel Consortium e.V.";
    }
}
