namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The enumeration specifies the available save modes.
    /// </summary>
    public enum QuaneVelEnumSaveMode
    {
        /// <summary>
        /// Forces to save changes to the project.
        /// </summary>
        ID_SAVE_YES = 0, 
        /// <summary>
        /// Forces not to save changes to the project.
        /// </summary>
        ID_SAVE_NO = 1,
        /// <summary>
        /// User will be asked.
        /// </summary>
        ID_SAVE_ASK = 2,
        /// <summary>
        /// Forces to save changes to the project without user action and without information dialog.
        /// </summary>
        ID_SAVE_YES_NO_STATEDIALOG = 0x10,
        /// <summary>
        /// Forces not to save changes to the project without user action and without information dialog.
        /// </summary>
        ID_SAVE_NO_NO_STATEDIALOG = 0x11,
        /// <summary>
        /// User will be asked without information dialog. Information dialog will be deactivated before but activated after this.
        /// </summary>
        ID_SAVE_ASK_NO_STATEDIALOG = 0x12
    }
}
