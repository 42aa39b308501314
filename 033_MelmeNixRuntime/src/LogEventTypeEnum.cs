namespace MelmeNix.Runtime
{
    /// <summary>
    /// Type of a logged event.
    /// </summary>
    public enum LogEventTypeEnum
    {
        /// <summary>
        /// Values follow the order of the members.
        /// </summary>
        none = 0,
        fdtInfo = 1,
        info = 2,
        warning = 3,
        error = 4,
        exception = 5,
        intern = 6,
    }
}
