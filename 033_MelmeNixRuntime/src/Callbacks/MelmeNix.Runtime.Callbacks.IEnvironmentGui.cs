/*
 * Declares the GUI services a caller requests by DTM id: opening windows and dialogs, message
 * boxes, progress display, caption lookup, and reporting a UI function that failed to close.
 */
using Fdt.Dtm.Functions;

namespace MelmeNix.Runtime.Callbacks
{
    public interface IEnvironmentGui
    {
        /// <summary>
        /// Window and dialog openers both take the window callback, whose CloseRequest carries a
        /// forced flag.
        /// </summary>
        IEnvironmentWindow OpenWindow(string dtmId, string caption, string functionId, bool isDefaultOfflineWindow, bool isDefaultOnlineWindow, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback);

        IEnvironmentDialog OpenDialog(string dtmId, string caption, bool captionIsApplicationId, bool sizable, IEnvironmentWindowCallback callback);

        /// <summary>
        /// Buttons, icon and default button are DTMDialog enums, and so is the returned result.
        /// </summary>
        DTMDialog.ResultMessageEnum ShowDialog(string dtmId, string text, string caption, DTMDialog.MessageButtonsEnum buttons, DTMDialog.MessageTypeEnum icon, DTMDialog.DefaultMessageButtonsEnum defaultButton, string helpFile, string helpContext);

        Fdt.Frame.Ui.IProgressUi ShowProgress(string dtmId, string caption, Fdt.Frame.Ui.CancelEventHandler cancelCallback);
        
        string GetWindowCaption(string dtmId, string defaultCaption, bool defaultCaptionIsApplicationId);

        bool NotifyUiFunctionFailedToClose(string dtmId, UiFunction uiFunction, string dtmTag, bool unexpectedError);
    }
}
