namespace MelmeNix.Runtime.Fdt1Runtime.PlatformDependent
{
    /// <summary>
    /// This interface must be provided for platform-dependent adaption.
    /// </summary>
    internal interface IComFactory
    {
        /// <summary>
        /// Creates a COM object from its ProgId.
        /// </summary>
        object CreateInstance(string progId);
    }
}
