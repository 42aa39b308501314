namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Enumerations used by DTM dialogs.
    /// </summary>
    public static class DTMDialog
    {
        /// <summary>
        /// The button values here start at 0 with buttonAbort.
        /// </summary>
        public enum DefaultMessageButtonsEnum
        {
            buttonAbort = 0,
            buttonRetry = 1,
            buttonIgnore = 2,
            buttonOk = 3,
            buttonCancel = 4,
            buttonYes = 5,
            buttonNo = 6,
            buttonNone = 7,

            // The same values under the names the FDT 3 runtime uses.
            OK = buttonOk,
            CANCEL = buttonCancel,
            YES = buttonYes,
            NO = buttonNo,
            NONE = buttonNone,

            // The same values under the names the FDT 2 runtime uses.
            Ok = buttonOk,
            Cancel = buttonCancel,
            Yes = buttonYes,
            No = buttonNo,
            None = buttonNone,

            // The same value under the name the FDT 1.2 runtime uses (the first button).
            Button1 = buttonOk
        }

        public enum MessageButtonsEnum
        {
            buttonsAbortRetryIgnore = 0,
            buttonsOk = 1,
            buttonsOkCancel = 2,
            buttonsRetryCancel = 3,
            buttonsYesNo = 4,
            buttonsYesNoCancel = 5,

            // The same values under the names the FDT 3 runtime uses.
            OK = buttonsOk,
            OKCancel = buttonsOkCancel,
            YesNo = buttonsYesNo,
            YesNoCancel = buttonsYesNoCancel,

            // The same values under the names the FDT 2 runtime uses.
            Ok = buttonsOk,
            OkCancel = buttonsOkCancel
        }

        public enum MessageTypeEnum
        {
            messageExclamation = 0,
            messageInformation = 1,
            messageQuestion = 2,
            messageStop = 3,

            // The same values under the names the FDT 3 runtime uses.
            Error = messageStop,
            Information = messageInformation,
            Question = messageQuestion,
            Warning = messageExclamation,

            // The same value under the name the FDT 2 runtime uses.
            Exclamation = messageExclamation,

            // The same value under the name the FDT 1.2 runtime uses.
            Ok = messageInformation
        }

        /// <summary>
        /// In this enum nobutton is 0, so every button value is one higher than in
        /// DefaultMessageButtonsEnum, for example buttonOk is 4 here and 3 there. Map them by name,
        /// not by number.
        /// </summary>
        public enum ResultMessageEnum
        {
            nobutton = 0,
            buttonAbort = 1,
            buttonRetry = 2,
            buttonIgnore = 3,
            buttonOk = 4,
            buttonCancel = 5,
            buttonYes = 6,
            buttonNo = 7,

            // The same values under the names the FDT 3 runtime uses.
            NONE = nobutton,
            OK = buttonOk,
            CANCEL = buttonCancel,
            YES = buttonYes,
            NO = buttonNo,
            CBCLICKED,
            RBCLICKED,
            APPLYUI,

            // FDT 2 results without a button: the answer was not valid, the dialog timed out, the upper bound.
            INVALID,
            TIMEOUT,
            MAXRESULT
        }

        /// <summary>
        /// Status of a dialog request: not supported, denied, system response or ok.
        /// </summary>
        public enum ResultStatusEnum
        {
            notSupported = 0,
            denied = 1,
            systemResponse = 2,
            ok = 3,
        }
    }
}
