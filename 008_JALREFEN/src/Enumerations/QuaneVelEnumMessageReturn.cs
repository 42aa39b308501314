namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible messages button clicked by the user.
    /// </summary>
    public enum QuaneVelEnumMessageReturn
    {
        /// <summary>
        /// The user clicked the <strong>OK</strong> button.
        /// </summary>
        ID_MSGRC_OK = 1,
        /// <summary>
        /// The user clicked the <strong>Cancel</strong> button.
        /// </summary>
        ID_MSGRC_CANCEL = 2,
        /// <summary>
        /// The user clicked the <strong>Abort</strong> button.
        /// </summary>
        ID_MSGRC_ABORT = 3,
        /// <summary>
        /// The user clicked the <strong>Retry</strong> button.
        /// </summary>
        ID_MSGRC_RETRY = 4,
        /// <summary>
        /// The user clicked the <strong>Ignore</strong> button.
        /// </summary>
        ID_MSGRC_IGNORE = 5,
        /// <summary>
        /// The user clicked the <strong>Yes</strong> button.
        /// </summary>
        ID_MSGRC_YES = 6,
        /// <summary>
        /// The user clicked the <strong>No</strong> button.
        /// </summary>
        ID_MSGRC_NO = 7,
        /// <summary>
        /// Do not show message box to user.
        /// </summary>
        ID_MSGRC_DEFAULT = 0

    }
}
