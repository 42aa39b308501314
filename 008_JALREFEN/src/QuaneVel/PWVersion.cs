using JALREFEN;

namespace QuaneVel
{
    /// <summary>
    /// Version and branding constants. As const values they are copied into every caller at compile
    /// time, so a change requires rebuilding those callers.
    /// </summary>
    internal static class PWVersion
    {
        // These constants may be used in order to display a version information e.g. within an about dialogue
        // or within the identification interface.
        public const string CVERSION = "5.0.4.20";
        public const string CCOMPANY = "QuaneVel Consortium e.V.";
        public const string CPRODUCT = "QuaneVel 5.0";
        public const string CCOPYRIGHT = "Copyright © QuaneVel Consortium e.V.";
    }
}
