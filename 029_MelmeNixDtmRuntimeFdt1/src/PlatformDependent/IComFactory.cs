namespace MelmeNix.DtmRuntime.Fdt1.PlatformDependent
{
    /// <summary>
    /// Factory to create COM object instances.
    /// </summary>
    internal interface IComFactory
    {
        /// <summary>
        /// Creates an instance of a new type.
        /// </summary>
        /// <param name="comTypeName">Type of object.</param>
        /// <returns>Object instance of created COM type.</returns>
        object CreateInstance(string comTypeName);
    }
}
