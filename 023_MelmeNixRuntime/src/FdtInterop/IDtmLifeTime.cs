namespace MelmeNix.Runtime.FdtInterop
{
    using System;

    /// <summary>
    /// State machine for <see cref="IDtmContainer"/>.<br/>
    /// Used from DTMmanager and DTMcontainer - to avoid recursive dependancies
    /// </summary>
    internal interface IDtmLifeTime //  PRQA S 3218
    {
        /// <summary>
        /// Unique plug-in identity.
        /// </summary>
        Guid SystemTag { get; }
        bool IsActive { get; }
        /// <summary>
        /// True while the plug-in is open or has an open child plug-in.
        /// </summary>
        bool IsRunning { get; } // Opened or has opened child DTM
        bool HasActiveParent { get; }
        bool HasActiveChild { get; }
        /// <summary>
        /// Time of last use in UTC, used for unload ranking.
        /// </summary>
        DateTime LastAccessUtcTime { get; }

        event ActiveStateChangedEvent ActiveStateChanged;

        /// <summary>
        /// False means the release was refused or failed.
        /// </summary>
        bool Release();
    }
}
