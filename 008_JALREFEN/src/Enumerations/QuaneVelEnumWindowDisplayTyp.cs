namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Specifies the window display type of which the application shall create for a device function.
    /// </summary>
    public enum QuaneVelEnumWindowDisplayTyp
    {
        /// <summary>
        /// Embedded window within the main MDI interface
        /// </summary>
        ID_STANDARD = 0,
        /// <summary>
        /// A child window with a fixed border is opened within the main MDI interface.
        /// </summary>
        ID_MODAL_FIXEDBORDER = 1,
        /// <summary>
        /// A child window sizable border is opened within the main MDI interface.
        /// </summary>
        ID_MODAL_SIZINGBORDER = 2,
        /// <summary>
        /// The window is opened as a dockable window, specific for VS integration.
        /// </summary>
        ID_DOCKABLE = 3
    };
}
