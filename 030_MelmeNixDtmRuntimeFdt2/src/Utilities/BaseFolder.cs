namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// The folder a relative path of the FDT 2 runtime's settings is resolved against.
    /// </summary>
    internal enum BaseFolder
    {
        /// <summary>The folder of the running application.</summary>
        ApplicationFolder,

        /// <summary>The folder of the application data of all users of the machine.</summary>
        AllUsersProfile
    }
}
