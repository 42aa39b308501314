namespace MelmeNix.Runtime
{
    /// <summary>
    /// State of a project file.
    /// </summary>
    public enum ProjectFileState
    {
        /// <summary>
        /// Valid is 0; ReadOnly and Invalid are the other file states.
        /// </summary>
        Valid = 0,
        ReadOnly = 1,
        Invalid = 2,
    }
}
