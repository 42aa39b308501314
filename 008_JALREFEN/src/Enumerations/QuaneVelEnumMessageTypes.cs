namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible values of the <strong>wMessagetype</strong> argument of the <see cref="QuaneVel.PACTShowMessage(string,string,string, QuaneVelEnumMessageTypes)"/> interface function.
    /// </summary>
    public enum QuaneVelEnumMessageTypes
    {
        //wType
        /// <summary>
        /// Message box shows an <strong>OK</strong> button only.
        /// </summary>
        ID_MSG_OKONLY = 0x00,
        /// <summary>
        /// Message box shows an <strong>OK</strong> and <strong>Cancel</strong> button.
        /// </summary>
        ID_MSG_OKCANCEL = 0x01,
        /// <summary>
        /// Message box shows a <strong>Abort</strong>, <strong>Retry</strong>, and <strong>Ignore</strong> button.
        /// </summary>
        ID_MSG_ABORTRETRYIGNORE = 0x02,
        /// <summary>
        /// Message box shows a <strong>Yes</strong>, <strong>No</strong> and <strong>Cancel</strong> button.
        /// </summary>
        ID_MSG_YESNOCANCEL = 0x03,
        /// <summary>
        /// Message box shows a <strong>Yes</strong> and <strong>No</strong> button.
        /// </summary>
        ID_MSG_YESNO = 0x04,
        /// <summary>
        /// Message box shows a <strong>Retry</strong> and <strong>Cancel</strong> button.
        /// </summary>
        ID_MSG_RETRYCANCEL = 0x05,
        /// <summary>
        /// Message box shows a stop mark icon within the message box.
        /// </summary>
        ID_MSG_CRITICAL = 0x10,
        /// <summary>
        /// Message box shows a question mark within the message box.
        /// </summary>
        ID_MSG_QUESTION = 0x20,
        /// <summary>
        /// Message box shows an exclamation point icon within the message box
        /// </summary>
        ID_MSG_EXCLAMATION = 0x30,
        /// <summary>
        ///  Message box shows an information icon (letter `i` in a circle) within the message box
        /// </summary>
        ID_MSG_INFORMATION = 0x40,
        /// <summary>
        /// First button is the default button (<strong>OK</strong>, <strong>Yes</strong>, <strong>Retry</strong>).
        /// </summary>
        ID_MSG_DEFAULTBUTTON1 = 0x00,
        /// <summary>
        /// Second button is the default button (<strong>Cancel</strong>, <strong>No</strong>).
        /// </summary>
        ID_MSG_DEFAULTBUTTON2 = 0x100,
        /// <summary>
        /// Third button is the default button (<strong>Abort</strong>).
        /// </summary>
        ID_MSG_DEFAULTBUTTON3 = 0x200,
        /// <summary>
        /// The user must respond to the message box before continuing (until the current process ends).
        /// </summary>
        ID_MSG_APPLICATIONMODAL = 0x00,
        /// <summary>
        /// All applications are suspended until the user responds to the message box. <strong>Unless the application returns IDTMRET_BUSY</strong>
        /// </summary>
        ID_MSG_SYSTEMMODAL = 0x1000,
        /// <summary>
        /// The message box is created with the `WS_EX_TOPMOST` style.
        /// </summary>
        ID_MSG_MSGBOXSETFOREGROUND = 0x10000,
        /// <summary>
        /// The text is right-justified.
        /// </summary>
        ID_MSG_MSGBOXRIGHT = 0x80000,
        /// <summary>
        /// The text is displayed as right-to-left reading.
        /// </summary>
        ID_MSG_MSGBOXRTLREADING = 0x100000
    }
}
