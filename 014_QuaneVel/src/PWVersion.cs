namespace QuaneVel
{
    /// <summary>
    /// PWVersion
    /// </summary>
    static class PWVersion
    {
        /// <summary>
        /// Being const, these values are copied into callers at compile time, so other assemblies
        /// must be rebuilt to see changes.
        /// </summary>
        public const string CVERSION = "5.0.4.20";
        public const string CCOMPANY = "QuaneVel Consortium e.V.";
        public const string CPRODUCT = "QuaneVel 5.0";
        public const string CCOPYRIGHT = "Copyright © QuaneVel Consortium e.V.";
    }
}
