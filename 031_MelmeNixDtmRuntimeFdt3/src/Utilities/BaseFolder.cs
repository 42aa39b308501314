namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// The folder a relative path of the FDT 3 runtime's settings is resolved against.
    /// </summary>
    internal enum BaseFolder
    {
        /// <summary>The folder of the running application.</summary>
        AppRoot
    }
}
