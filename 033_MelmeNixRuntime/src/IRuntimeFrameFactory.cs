namespace MelmeNix.Runtime
{
    /// <summary>
    /// Creates frame instances.
    /// </summary>
    public interface IRuntimeFrameFactory
    {
        /// <summary>
        /// The configuration string is passed through unchanged to the frame implementation.
        /// </summary>
        IRuntimeFrame CreateRuntimeFrame(string runtimeFrameConfig);
    }
}
