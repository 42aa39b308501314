namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a language supported by a device type.
    /// </summary>
    public interface ILanguageEntry
    {
        /// <summary>
        /// Language identifier of this entry as a string.
        /// </summary>
        string LCID { get; }
        /// <summary>
        /// Despite the plural name, this holds a single device type.
        /// </summary>
        IDeviceTypeInfoEntry DeviceTypes { get; }
    }
}
