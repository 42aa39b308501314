namespace MelmeNix.Runtime.BackwardCompatible
{
    /// <summary>
    /// How strictly types met while deserializing persisted data are bound to assemblies.
    /// </summary>
    public class TypeBindingPolicy
    {
        /// <summary>
        /// When true, an assembly of a persisted type must be strong named and carry the expected public key
        /// token; the runtime's own assemblies here are not signed, so the default is false.
        /// </summary>
        public bool CheckPublicKeyToken { get; set; }
    }
}
