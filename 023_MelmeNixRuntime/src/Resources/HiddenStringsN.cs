namespace MelmeNix.Runtime
{
    /// <summary>
    /// Look-up of the runtime's hidden strings by number (the files that do not import it under an alias use it
    /// as n.dz). The texts are not part of the sources; each look-up answers with a placeholder made from its
    /// number.
    /// </summary>
    internal static class n
    {
        public static string dz(int id)
        {
            return global::RuntimeFrame.Common.dOwzPCCRaW.dz(id);
        }
    }
}
