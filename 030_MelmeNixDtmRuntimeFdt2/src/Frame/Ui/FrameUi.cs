using System;
using System.Windows;
using MelmeNix.DtmInterop.FdtAdapter;
using MelmeNix.DtmRuntime.Fdt2.Frame.Ui.Actions;
using MelmeNix.DtmRuntime.Fdt2.Resources;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;
using ProgressCallback = Fdt.Frame.Ui.CancelEventHandler;
using CallbackAdapter = MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

namespace MelmeNix.DtmRuntime.Fdt2.Frame.Ui
{
    /// <summary>
    /// Frame UI functions that DTM can call.
    /// </summary>
    internal class FrameUi : BaseAspectsFdt2, Fdt.Frame.Ui.IFrameUi
    {
        /// <summary>
        /// Queue with asynchronous functions that are called from DTM.
        /// </summary>
        private readonly ICallbackQueue callbackQueue;

        /// <summary>
        /// DTM container that contains this instance of FrameUi.
        /// </summary>
        private readonly IDtmContainerFdt2 dtmContainer;

        /// <summary>
        /// UI Gui that is running inside DTM container environment.
        /// </summary>
        private readonly IEnvironmentGui gui;

        /// <summary>
        /// Resolves its collaborators from the IoC container at construction, so the environment
        /// and the DTM container must be registered before any FrameUi is created. The container
        /// resolved as IDtmContainer must implement IDtmContainerFdt2, or the cast throws
        /// InvalidCastException.
        /// </summary>
        public FrameUi(IBaseAspects aspects)
            : base(aspects)
        {
            var env = IocContainer.Resolve<IDtmContainerEnvironmentFdt2>();
            dtmContainer = (IDtmContainerFdt2)IocContainer.Resolve<IDtmContainer>();
            callbackQueue = env.CallbackQueue;
            gui = env.Environment.EnvironmentGui;
        }

        #region Fdt2 only FDT1.2 Api

        /// <summary>
        /// All ShowMessageBox overloads funnel into the private method below. Omitted arguments
        /// default to a null title, an OK button, no image and OK as the default result.
        /// </summary>
        MessageBoxResult Fdt.Frame.Ui.IFrameUi.ShowMessageBox(string message)
        {
            return ShowMessageBox(message, null, MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.OK);
        }

        MessageBoxResult Fdt.Frame.Ui.IFrameUi.ShowMessageBox(string message, string title)
        {
            return ShowMessageBox(message, title, MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.OK);
        }

        MessageBoxResult Fdt.Frame.Ui.IFrameUi.ShowMessageBox(string message, string title, MessageBoxButton button)
        {
            return ShowMessageBox(message, title, button, MessageBoxImage.None, MessageBoxResult.OK);
        }

        MessageBoxResult Fdt.Frame.Ui.IFrameUi.ShowMessageBox(string message, string title, MessageBoxButton button, MessageBoxImage image)
        {
            return ShowMessageBox(message, title, button, image, MessageBoxResult.OK);
        }

        MessageBoxResult Fdt.Frame.Ui.IFrameUi.ShowMessageBox(string message, string title, MessageBoxButton button, MessageBoxImage image,
            MessageBoxResult defaultResult)
        {
            return ShowMessageBox(message, title, button, image, defaultResult);
        }

        /// <summary>
        /// Shows a systemwide MessageBox where only the DTM instance belonging to this FrameUi instance will block until the box is clicked.
        /// </summary>
        /// <param name="message">Message that will be shown to user in the box.</param>
        /// <param name="title">Title of the box.</param>
        /// <param name="button">Enables identification of which buttons to display. The default is MessageBoxButton.OK</param>
        /// <param name="image">Identifies the icon to display. The default is MessageBoxImage.None.</param>
        /// <param name="defaultResult">Specifies the default result of the message box.</param>
        /// <returns>The MessageBoxResult value</returns>
        private MessageBoxResult ShowMessageBox(string message, string title, MessageBoxButton button, MessageBoxImage image,
            MessageBoxResult defaultResult)
        {
            // The dialog is keyed by this DTM's id, so the environment GUI can tie the box to the
            // owning DTM. The two trailing empty strings are passed unchanged.
            string dtmId = dtmContainer.DtmId;
            var result =
                gui.ShowDialog(dtmId, message, title, MapMessageButton(button), MapMessageImage(image), MapResultButton(defaultResult),
                    String.Empty, String.Empty);
            return MapMessageResult(result);
        }

        /// <summary>
        /// Unknown button values fall back to a plain OK button rather than throwing.
        /// </summary>
        private static Runtime.Callbacks.DTMDialog.MessageButtonsEnum MapMessageButton(MessageBoxButton source)
        {
            switch (source)
            {
                case MessageBoxButton.OK:
                    return Runtime.Callbacks.DTMDialog.MessageButtonsEnum.Ok;
                case MessageBoxButton.OKCancel:
                    return Runtime.Callbacks.DTMDialog.MessageButtonsEnum.OkCancel;
                case MessageBoxButton.YesNo:
                    return Runtime.Callbacks.DTMDialog.MessageButtonsEnum.YesNo;
                case MessageBoxButton.YesNoCancel:
                    return Runtime.Callbacks.DTMDialog.MessageButtonsEnum.YesNoCancel;
                default:
                    return Runtime.Callbacks.DTMDialog.MessageButtonsEnum.Ok;
            }
        }

        /// <summary>
        /// Asterisk maps to Information and Hand maps to Error. Any other image, including None,
        /// Stop, Warning and Error, falls to the default and shows as Information.
        /// </summary>
        private static Runtime.Callbacks.DTMDialog.MessageTypeEnum MapMessageImage(MessageBoxImage source)
        {
            switch (source)
            {
                case MessageBoxImage.Exclamation:
                    return Runtime.Callbacks.DTMDialog.MessageTypeEnum.Exclamation;
                case MessageBoxImage.Asterisk:
                    return Runtime.Callbacks.DTMDialog.MessageTypeEnum.Information;
                case MessageBoxImage.Question:
                    return Runtime.Callbacks.DTMDialog.MessageTypeEnum.Question;
                case MessageBoxImage.Hand:
                    return Runtime.Callbacks.DTMDialog.MessageTypeEnum.Error;
                default:
                    return Runtime.Callbacks.DTMDialog.MessageTypeEnum.Information;
            }
        }

        /// <summary>
        /// Unknown default results map to None, meaning no preselected button.
        /// </summary>
        private static Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum MapResultButton(MessageBoxResult source)
        {
            switch (source)
            {
                case MessageBoxResult.Cancel:
                    return Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.Cancel;
                case MessageBoxResult.No:
                    return Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.No;
                case MessageBoxResult.None:
                    return Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.None;
                case MessageBoxResult.OK:
                    return Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.Ok;
                case MessageBoxResult.Yes:
                    return Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.Yes;
                default:
                    return Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.None;
            }
        }

        /// <summary>
        /// INVALID, TIMEOUT and MAXRESULT have no MessageBoxResult counterpart and throw
        /// ArgumentException, so a dialog that times out surfaces to the DTM as an exception. The
        /// final throw covers values outside the enum.
        /// </summary>
        private static MessageBoxResult MapMessageResult(Runtime.Callbacks.DTMDialog.ResultMessageEnum source)
        {
            switch (source)
            {
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.CANCEL:
                    return MessageBoxResult.Cancel;
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.NO:
                    return MessageBoxResult.No;
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.OK:
                    return MessageBoxResult.OK;
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.YES:
                    return MessageBoxResult.Yes;
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.NONE:
                    return MessageBoxResult.None;
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.INVALID:
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.TIMEOUT:
                case Runtime.Callbacks.DTMDialog.ResultMessageEnum.MAXRESULT:
                    throw new ArgumentException(string.Empty, nameof(source));
            }

            throw new ArgumentException(string.Empty, nameof(source));
        }

        #endregion

        /// <summary>
        /// Shows a systemwide Progress user interface that only is locked by the DTM instance belonging to this FrameUi instance.
        /// User cannot work with this DTM any longer - at least as long as the progress gui is visible.
        /// </summary>
        /// <param name="message">Message that will be shown to user</param>
        /// <param name="cancelCallback">If not null, a Cancel button will be shown. If the user presses this button, this callback will be called.</param>
        /// <returns>A ProgressGuiWrapper instance that can be used to close this dialog (DtmUi needs to call the .Close() function).</returns>
        public Fdt.Frame.Ui.IProgressUi ShowProgress(string message, ProgressCallback cancelCallback)
        {
            string dtmId = dtmContainer.DtmId;
            // The cancel delegate is wrapped so the environment GUI can call it. Per the doc
            // comment, a null callback means no Cancel button is shown.
            var callbackAdapter = CallbackAdapter.CallbackAdapterFactory.Wrap(cancelCallback);
            var progress = gui.ShowProgress(dtmId, message, callbackAdapter);
            // The returned object is what the DTM UI must close, so it has to stay adapted to
            // IProgressUi.
            return DataMapper.Adapt<Fdt.Frame.Ui.IProgressUi>(progress);
        }

        #region Open DTM UI as child

        IAsyncResult Fdt.Frame.Ui.IFrameUi.BeginOpenDtmUi(Fdt.Dtm.Functions.UiFunction function, AsyncCallback callback, object asyncState)
        {
            // Opening a DTM UI is queued as a job on the callback queue rather than run inline.
            // The completion callback and state travel with the queued job.
            var job = new FrameOpenDtmUiJob(this, dtmContainer.SystemTag, function, dtmContainer);
            var result = callbackQueue.AddJob(job, callback, asyncState);
            return result;
        }

        void Fdt.Frame.Ui.IFrameUi.EndOpenDtmUi(IAsyncResult result)
        {
            // Only waits for completion and rethrows job errors. The open-as-child call returns no
            // value to the DTM.
            callbackQueue.GetResult(result);
        }

        #endregion

        #region Close DTM UI

        IAsyncResult Fdt.Frame.Ui.IFrameUi.BeginCloseDtmUi(Fdt.InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            IDtmUiContainerFdt2 uiContainer;
            // Validates the invoke id before queuing, so an unknown id fails synchronously in
            // Begin instead of later in End.
            var exists = dtmContainer.TryGetUiContainer(invokeId, out uiContainer);
            if (!exists)
            {
                throw new ArgumentException(DtmRuntimeFdt2Resources.ArgumentExceptionInvokeIdToCloseDtmUiNotExist, nameof(invokeId));
            }

            var job = new FrameCloseDtmUiJob(this, dtmContainer.SystemTag, uiContainer);
            var result = callbackQueue.AddJob(job, callback, asyncState);
            return result;
        }

        void Fdt.Frame.Ui.IFrameUi.EndCloseDtmUi(IAsyncResult result)
        {
            callbackQueue.GetResult(result);
        }

        #endregion

        #region Open DTM Ui Modal

        IAsyncResult Fdt.Frame.Ui.IFrameUi.BeginOpenDtmUiModal(Fdt.Dtm.Functions.UiFunction function, AsyncCallback callback, object asyncState)
        {
            var job = new FrameOpenDtmUiModalJob(this, dtmContainer.SystemTag, function, dtmContainer);
            var result = callbackQueue.AddJob(job, callback, asyncState);
            return result;
        }

        Fdt.Dtm.Functions.FunctionResult Fdt.Frame.Ui.IFrameUi.EndOpenDtmUiModal(IAsyncResult result)
        {
            // GetResult returns the modal job's result, the FunctionResult of the UI function.
            var frameResult = callbackQueue.GetResult(result) as Fdt.Dtm.Functions.FunctionResult;
            return frameResult;
        }

        #endregion
    }
}
