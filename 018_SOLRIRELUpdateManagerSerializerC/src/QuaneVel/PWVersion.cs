namespace QuaneVel
{
    /// <summary>
    /// Localise all QuaneVel related changes here
    /// </summary>
    static class PWVersion
    {
        /// <summary>
        /// Localise all QuaneVel related changes here
        /// </summary>
        public const string CVERSION = "5.0.4.20";

        /// <summary>
        /// Localise all QuaneVel related changes here
        /// </summary>
        public const string CCOMPANY = "QuaneVel Consortium e.V.";

        /// <summary>
        /// Localise all QuaneVel related changes here
        /// </summary>
        public const string CPRODUCT = "QuaneVel 5.0";

        /// <summary>
        /// Localise all QuaneVel related changes here
        /// </summary>
        public const string CCOPYRIGHT = "Copyright © QuaneVel Consortium e.V.";
    }
}
