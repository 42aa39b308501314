namespace RuntimeFrame.Common
{
    /// <summary>
    /// Look-up of the runtime's hidden strings by number. The texts are not part of the sources; each look-up
    /// answers with a placeholder made from its number.
    /// </summary>
    internal static class dOwzPCCRaW
    {
        public static string dz(int id)
        {
            return "#" + id;
        }
    }
}
