namespace QuaneVel
{
    /// <summary>
    /// version information of the application
    /// </summary>
    internal static class PWVersion
    {
        /// <summary>
        /// Constants are compiled into every assembly that uses them, so referencing assemblies
        /// keep the old value until they are rebuilt.
        /// </summary>
        public const string CVERSION = "6.3.0.29";
        public const string CCOMPANY = "Sample Association";
        public const string CPRODUCT = "QuaneVel";
        public const string CCOPYRIGHT = "Copyright © Sample Association";
        public static readonly System.DateTime CVERSIONDATE = new System.DateTime(2026, 7, 6);
    }
}
