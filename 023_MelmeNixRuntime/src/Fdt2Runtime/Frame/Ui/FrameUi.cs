/*
 * Implements IFrameUi for one FDT 2.x DTM. Message boxes and progress windows go straight to the
 * environment GUI, tagged with the DTM container's ID. Opening and closing DTM UIs are queued as
 * jobs on the callback queue and completed through Begin/End pairs. WPF message box parameters are
 * translated to and from the DTMDialog enums; unknown inputs map to defaults, and unsupported
 * dialog answers raise ArgumentException. The container, callback queue and environment GUI are
 * resolved once in the constructor and shared by all calls.
 */
using System;
using System.Windows;

using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Frame.Ui;

using MelmeNix.Runtime;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.Fdt2Runtime.Frame.Ui.Actions;
using MelmeNix.Runtime.Fdt2Runtime.Project;
using MelmeNix.Runtime.Fdt2Runtime.Project.Ui;
using MelmeNix.Runtime.FdtInterop;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Resources;

namespace MelmeNix.Runtime.Fdt2Runtime.Frame.Ui
{
    /// <summary>The Frame UI interface.</summary>
    internal class FrameUi : BaseAspects, IFrameUi
    {
        /// <summary>
        /// Runs the open and close jobs. Its GetResult hands their outcome back in the End methods.
        /// </summary>
        private readonly ICallbackQueue _callbackQueue;

        private readonly Fdt2DtmContainer _dtmContainer;
        private readonly IEnvironmentGui _environmentGui;

        #region Ctor

        /// <summary>
        /// Resolves the container environment and the DTM container from IocContainer. The
        /// container is cast to Fdt2DtmContainer, so any other IDtmContainer implementation makes
        /// construction throw.
        /// </summary>
        public FrameUi(BaseAspects baseAspects) : base(baseAspects)
        {
            IFdt2DtmContainerEnvironment env = IocContainer.Resolve<IFdt2DtmContainerEnvironment>();
            _dtmContainer = (Fdt2DtmContainer)IocContainer.Resolve<IDtmContainer>();

            _callbackQueue = env.CallbackQueue;
            _environmentGui = env.Environment.EnvironmentGui;
        }

        #endregion

        #region IFrameUi Members

        /// <summary>
        /// Each overload forwards to the private ShowMessageBox, which fills omitted arguments with
        /// a null caption, the OK button, no image and an OK default.
        /// </summary>
        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText)
        {
            return ShowMessageBox(messageBoxText);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption)
        {
            return ShowMessageBox(messageBoxText, caption);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button)
        {
            return ShowMessageBox(messageBoxText, caption, button);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            return ShowMessageBox(messageBoxText, caption, button, icon);
        }

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
        {
            return ShowMessageBox(messageBoxText, caption, button, icon, defaultResult);
        }

        /// <summary>Shows a progressbar and a cancel button with related cancel event and informs during the execution of a function about the progress. 
        /// This method can also be used to display an endless progress bar. If an endless progress bar is shown, the message in input parameter TextMessage should be something like "Please wait ....</summary>
        /// <param name="message">Is a <see cref="String"/> containing the message that should be displayed to the user.</param>
        /// <param name="cancelCallback"><see cref="CancelEventHandler"/> callback method to perform the cancel operation.</param>
        /// <returns>Instance of an object representing the progress modeless window.</returns>
        public IProgressUi ShowProgress(string message, CancelEventHandler cancelCallback)
        {
            // The progress window is bound to this DTM through its ID, and the cancel callback is
            // passed to the environment GUI unchanged.
            IProgressUi progressUi = _environmentGui.ShowProgress(_dtmContainer.DtmId, message, cancelCallback);
            return progressUi;
        }

        IAsyncResult IFrameUi.BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState)
        {
            // The job is owned by this container's system tag. EndOpenDtmUi fetches the job's
            // result and discards it, so the invoke ID is not returned to the caller.
            FrameOpenDtmUiJob job = new FrameOpenDtmUiJob(this, _dtmContainer.SystemTag, function, _dtmContainer);
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        void IFrameUi.EndOpenDtmUi(IAsyncResult asyncResult)
        {
            _callbackQueue.GetResult(asyncResult);
        }

        IAsyncResult IFrameUi.BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            // it is illegal to close a user interface that belongs to another device
            if (!_dtmContainer.TryGetUiContainer(invokeId, out Fdt2UiContainer uiContainer))
            {
                // The check runs before anything is queued, so an unknown invoke ID fails at once
                // inside BeginCloseDtmUi rather than through the async result.
                throw new ArgumentException(RuntimeFrameResources.ArgumentExceptionInvokeIdToCloseDtmUiNotExist, nameof(invokeId));
            }

            // The UI container found for the invoke ID is handed to the job, which requests the
            // close and throws when its result is fetched if the UI stayed open.
            FrameCloseDtmUiJob job = new FrameCloseDtmUiJob(this, _dtmContainer.SystemTag, uiContainer);
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        void IFrameUi.EndCloseDtmUi(IAsyncResult asyncResult)
        {
            _callbackQueue.GetResult(asyncResult);
        }

        IAsyncResult IFrameUi.BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState)
        {
            FrameOpenDtmUiModalJob job = new FrameOpenDtmUiModalJob(this, _dtmContainer.SystemTag, function, _dtmContainer);
            return _callbackQueue.AddJob(job, callback, asyncState);
        }

        FunctionResult IFrameUi.EndOpenDtmUiModal(IAsyncResult asyncResult)
        {
            // The as-cast yields null instead of throwing when the queue returns something other
            // than a FunctionResult.
            return _callbackQueue.GetResult(asyncResult) as FunctionResult;
        }

        #endregion

        #region Helper

        /// <summary>Invokes the message box.</summary>
        private MessageBoxResult ShowMessageBox(
            string messageBoxText,
            string caption = null,
            MessageBoxButton button = MessageBoxButton.OK,
            MessageBoxImage icon = MessageBoxImage.None,
            MessageBoxResult defaultResult = MessageBoxResult.OK)
        {
            // The DTM ID ties the dialog to this DTM. The answer is mapped back by ConvertResult,
            // which can throw for answers that have no WPF counterpart.
            DTMDialog.ResultMessageEnum result = _environmentGui.ShowDialog(
                _dtmContainer.DtmId,
                messageBoxText,
                caption,
                ConvertButton(button),
                ConvertImage(icon),
                ConvertDefaultButton(defaultResult),
                string.Empty,
                string.Empty);

            return ConvertResult(result);
        }

        /// <summary>
        /// Any value not listed falls back to a single OK button.
        /// </summary>
        private static DTMDialog.MessageButtonsEnum ConvertButton(MessageBoxButton button)
        {
            switch (button)
            {
                case MessageBoxButton.OK:
                    return DTMDialog.MessageButtonsEnum.buttonsOk;
                case MessageBoxButton.OKCancel:
                    return DTMDialog.MessageButtonsEnum.buttonsOkCancel;
                case MessageBoxButton.YesNo:
                    return DTMDialog.MessageButtonsEnum.buttonsYesNo;
                case MessageBoxButton.YesNoCancel:
                    return DTMDialog.MessageButtonsEnum.buttonsYesNoCancel;
                default:
                    return DTMDialog.MessageButtonsEnum.buttonsOk;
            }
        }

        /// <summary>
        /// MessageBoxImage.None is not listed, so a message box without an icon, like any unlisted
        /// value, is shown as messageInformation.
        /// </summary>
        private static DTMDialog.MessageTypeEnum ConvertImage(MessageBoxImage image)
        {
            switch (image)
            {
                case MessageBoxImage.Exclamation: // same as Warning
                    return DTMDialog.MessageTypeEnum.messageExclamation;
                case MessageBoxImage.Asterisk: // same as Information
                    return DTMDialog.MessageTypeEnum.messageInformation;
                case MessageBoxImage.Question:
                    return DTMDialog.MessageTypeEnum.messageQuestion;
                case MessageBoxImage.Hand: // same as Error, Stop 
                    return DTMDialog.MessageTypeEnum.messageStop;
                default:
                    return DTMDialog.MessageTypeEnum.messageInformation;
            }
        }

        /// <summary>
        /// Any value not listed maps to buttonNone.
        /// </summary>
        private static DTMDialog.DefaultMessageButtonsEnum ConvertDefaultButton(MessageBoxResult result)
        {
            switch (result)
            {
                case MessageBoxResult.Cancel:
                    return DTMDialog.DefaultMessageButtonsEnum.buttonCancel;
                case MessageBoxResult.No:
                    return DTMDialog.DefaultMessageButtonsEnum.buttonNo;
                case MessageBoxResult.None:
                    return DTMDialog.DefaultMessageButtonsEnum.buttonNone;
                case MessageBoxResult.OK:
                    return DTMDialog.DefaultMessageButtonsEnum.buttonOk;
                case MessageBoxResult.Yes:
                    return DTMDialog.DefaultMessageButtonsEnum.buttonYes;
                default:
                    return DTMDialog.DefaultMessageButtonsEnum.buttonNone;
            }
        }

        /// <summary>
        /// Abort, Retry and Ignore have no MessageBoxResult counterpart. Those answers, and any
        /// unknown value, raise ArgumentException out of ShowMessageBox and so out of every
        /// IFrameUi.ShowMessageBox overload.
        /// </summary>
        private static MessageBoxResult ConvertResult(DTMDialog.ResultMessageEnum result)
        {
            switch (result)
            {
                case DTMDialog.ResultMessageEnum.buttonCancel:
                    return MessageBoxResult.Cancel;
                case DTMDialog.ResultMessageEnum.buttonNo:
                    return MessageBoxResult.No;
                case DTMDialog.ResultMessageEnum.buttonOk:
                    return MessageBoxResult.OK;
                case DTMDialog.ResultMessageEnum.buttonYes:
                    return MessageBoxResult.Yes;
                case DTMDialog.ResultMessageEnum.nobutton:
                    return MessageBoxResult.None;
                case DTMDialog.ResultMessageEnum.buttonAbort:
                case DTMDialog.ResultMessageEnum.buttonRetry:
                case DTMDialog.ResultMessageEnum.buttonIgnore:
                default:
                    throw new ArgumentException("Invalid result of the Message Box.", nameof(result));
            }
        }

        #endregion
    }
}
