namespace MelmeNix.Runtime
{
    /// <summary>
    /// Help information of a device type.
    /// </summary>
    public interface IHelpInfo
    {
        /// <summary>
        /// Label shown to the user for this help entry.
        /// </summary>
        string Label { get; }
        string FileUrl { get; }
        string Parameters { get; }
        string Help { get; }
        string LCID { get; }
        /// <summary>
        /// Opens the help described by the file, parameters and language of this entry.
        /// </summary>
        void Run();
    }
}
