/*
 * Routes one DTM container's frame UI requests to the host environment. Every message box overload
 * funnels into ShowMessageBoxCore, which converts the WPF button, image and default-result enums
 * to DTMDialog enums, shows the dialog for the container's DtmId, and maps the clicked result
 * back. Opening and closing DTM UIs is wrapped in jobs queued on the environment's callback queue.
 * Each Begin method returns the queue's IAsyncResult, and the matching End method must pass it
 * back to the same queue to collect the outcome. The container, queue and GUI are resolved once,
 * in the constructor, and shared by all calls.
 */
using System;
using Fdt;
using Fdt.Dtm.Functions;
using Fdt.Frame.Ui;

using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities.AsyncCall;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Frame.Ui;
using MelmeNix.DtmRuntime.Fdt3.Frame.Ui.Actions;
// (The shared stand-in IFrameUi is declared with the WPF message box enums)
using MessageBoxButton = System.Windows.MessageBoxButton;
using MessageBoxImage = System.Windows.MessageBoxImage;
using MessageBoxResult = System.Windows.MessageBoxResult;


namespace MelmeNix.DtmRuntime.Fdt3.Frame.Ui
{
	internal class FrameUi : BaseAspectsFdt3, IFrameUi
	{
		/// <summary>
		/// Every Begin/End pair goes through this queue, so an IAsyncResult is only meaningful to
		/// the End method of this same instance's queue.
		/// </summary>
		private readonly ICallbackQueue mCallbackQueue;
		private readonly IDtmContainerFdt3 mDtmContainer;
		private readonly MelmeNix.Runtime.Callbacks.IEnvironmentGui mEnvironmentGui;

		public FrameUi(MelmeNix.Runtime.IBaseAspects aspects)
			: base(aspects)
		{
			// The environment is resolved first because both the callback queue and the GUI are
			// read from it below.
			IDtmContainerEnvironmentFdt3 environment = base.IocContainer.Resolve<IDtmContainerEnvironmentFdt3>(true);
			// The cast throws InvalidCastException if the registered IDtmContainer does not also
			// implement IDtmContainerFdt3.
			mDtmContainer = (IDtmContainerFdt3)base.IocContainer.Resolve<IDtmContainer>(true);
			mCallbackQueue = environment.CallbackQueue;
			mEnvironmentGui = environment.Environment.EnvironmentGui;
		}

		MessageBoxResult IFrameUi.ShowMessageBox(string message)
		{
			// With only a message, the dialog has a null caption, an OK button, no image (sent to
			// the dialog as Information) and OK as the default button.
			return ShowMessageBoxCore(message, null, MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.OK);
		}

		MessageBoxResult IFrameUi.ShowMessageBox(string message, string caption)
		{
			return ShowMessageBoxCore(message, caption, MessageBoxButton.OK, MessageBoxImage.None, MessageBoxResult.OK);
		}

		MessageBoxResult IFrameUi.ShowMessageBox(string message, string caption, MessageBoxButton buttons)
		{
			return ShowMessageBoxCore(message, caption, buttons, MessageBoxImage.None, MessageBoxResult.OK);
		}

		MessageBoxResult IFrameUi.ShowMessageBox(string message, string caption, MessageBoxButton buttons, MessageBoxImage image)
		{
			return ShowMessageBoxCore(message, caption, buttons, image, MessageBoxResult.OK);
		}

		MessageBoxResult IFrameUi.ShowMessageBox(string message, string caption, MessageBoxButton buttons, MessageBoxImage image, MessageBoxResult defaultResult)
		{
			return ShowMessageBoxCore(message, caption, buttons, image, defaultResult);
		}

		public IProgressUi ShowProgress(string text, CancelEventHandler cancelHandler)
		{
			// The progress display is tied to this container's DtmId, and cancelHandler is passed
			// through unchanged.
			return mEnvironmentGui.ShowProgress(mDtmContainer.DtmId, text, cancelHandler);
		}

		IAsyncResult IFrameUi.BeginOpenDtmUi(UiFunction uiFunction, AsyncCallback callback, object state)
		{
			// The job captures the container's SystemTag and the container itself at queue time;
			// the actual opening happens when the queue runs the job.
			FrameOpenDtmUiJob job = new FrameOpenDtmUiJob(this, mDtmContainer.SystemTag, uiFunction, mDtmContainer);
			return mCallbackQueue.AddJob(job, callback, state);
		}

		void IFrameUi.EndOpenDtmUi(IAsyncResult asyncResult)
		{
			// The queue's result object is discarded; this call only completes the asynchronous
			// operation.
			mCallbackQueue.GetResult(asyncResult);
		}

		IAsyncResult IFrameUi.BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object state)
		{
			IDtmUiContainerFdt3 uiContainer;
			// An unknown invokeId throws here, synchronously, before any job is queued, so the
			// callback is never invoked in that case.
			if (!mDtmContainer.TryGetUiContainer(invokeId, out uiContainer))
				throw new ArgumentException(MelmeNix.DtmRuntime.Fdt3.Resources.DtmRuntimeFdt3Resources.ArgumentExceptionInvokeIdToCloseDtmUiNotExist, "invokeId");

			FrameCloseDtmUiJob job = new FrameCloseDtmUiJob(this, mDtmContainer.SystemTag, uiContainer);
			return mCallbackQueue.AddJob(job, callback, state);
		}

		void IFrameUi.EndCloseDtmUi(IAsyncResult asyncResult)
		{
			mCallbackQueue.GetResult(asyncResult);
		}

		IAsyncResult IFrameUi.BeginOpenDtmUiModal(UiFunction uiFunction, AsyncCallback callback, object state)
		{
			FrameOpenDtmUiModalJob job = new FrameOpenDtmUiModalJob(this, mDtmContainer.SystemTag, uiFunction, mDtmContainer);
			return mCallbackQueue.AddJob(job, callback, state);
		}

		FunctionResult IFrameUi.EndOpenDtmUiModal(IAsyncResult asyncResult)
		{
			// The 'as' cast yields null when the queued job produced anything other than a
			// FunctionResult.
			FunctionResult result = mCallbackQueue.GetResult(asyncResult) as FunctionResult;
			return result;
		}

		//helper
		private MessageBoxResult ShowMessageBoxCore(string message, string caption, MessageBoxButton buttons, MessageBoxImage image, MessageBoxResult defaultResult)
		{
			// Example: ShowMessageBox("Save?", "Title", YesNo, Question, No) sends YesNo, Question
			// and NO to the dialog; if the user clicks Yes, YES comes back and is returned as
			// MessageBoxResult.Yes.
			MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum result = mEnvironmentGui.ShowDialog(mDtmContainer.DtmId, message, caption, dlgMsgBoxButton2Callback(buttons), dlgMsgBoxImage2Callback(image), dlgMsgBoxResultOfBtnClicked2Callback(defaultResult), string.Empty, string.Empty);
			return dlgBtnClickedRes2MsgBoxResult(result);
		}

		/// <summary>
		/// Any value not listed, including an out-of-range cast, falls back to a plain OK button.
		/// </summary>
		private static MelmeNix.Runtime.Callbacks.DTMDialog.MessageButtonsEnum dlgMsgBoxButton2Callback(MessageBoxButton buttons)
		{
			switch (buttons)
			{
			case MessageBoxButton.OK:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageButtonsEnum.OK;
			case MessageBoxButton.OKCancel:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageButtonsEnum.OKCancel;
			case MessageBoxButton.YesNoCancel:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageButtonsEnum.YesNoCancel;
			case MessageBoxButton.YesNo:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageButtonsEnum.YesNo;
			default:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageButtonsEnum.OK;
			}
		}

		/// <summary>
		/// In WPF, Stop and Error share Hand's value, Warning shares Exclamation's and Information
		/// shares Asterisk's, so they map the same way; None and unknown values become Information.
		/// </summary>
		private static MelmeNix.Runtime.Callbacks.DTMDialog.MessageTypeEnum dlgMsgBoxImage2Callback(MessageBoxImage image)
		{
			switch (image)
			{
			case MessageBoxImage.Hand:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageTypeEnum.Error;
			case MessageBoxImage.Question:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageTypeEnum.Question;
			case MessageBoxImage.Exclamation:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageTypeEnum.Warning;
			case MessageBoxImage.Asterisk:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageTypeEnum.Information;
			default:
				return MelmeNix.Runtime.Callbacks.DTMDialog.MessageTypeEnum.Information;
			}
		}

		/// <summary>
		/// Unlisted values fall back to NONE, so no button is preselected.
		/// </summary>
		private static MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum dlgMsgBoxResultOfBtnClicked2Callback(MessageBoxResult defaultResult)
		{
			switch (defaultResult)
			{
			case MessageBoxResult.No:
				return MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.NO;
			case MessageBoxResult.None:
				return MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.NONE;
			case MessageBoxResult.OK:
				return MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.OK;
			case MessageBoxResult.Cancel:
				return MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.CANCEL;
			case MessageBoxResult.Yes:
				return MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.YES;
			default:
				return MelmeNix.Runtime.Callbacks.DTMDialog.DefaultMessageButtonsEnum.NONE;
			}
		}

		/// <summary>
		/// Only the five button results map back; checkbox, radio button and apply notifications
		/// and unknown values throw ArgumentException, which propagates out of every ShowMessageBox
		/// overload.
		/// </summary>
		private static MessageBoxResult dlgBtnClickedRes2MsgBoxResult(MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum resultFromDialogBtnClicked)
		{
			switch (resultFromDialogBtnClicked)
			{
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.CANCEL:
				return MessageBoxResult.Cancel;
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.YES:
				return MessageBoxResult.Yes;
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.OK:
				return MessageBoxResult.OK;
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.NO:
				return MessageBoxResult.No;
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.NONE:
				return MessageBoxResult.None;
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.CBCLICKED:
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.RBCLICKED:
			case MelmeNix.Runtime.Callbacks.DTMDialog.ResultMessageEnum.APPLYUI:
				throw new ArgumentException("unexpected result of dialog query", "resultFromDialogBtnClicked");
			default:
				throw new ArgumentException("unexpected result of dialog query", "resultFromDialogBtnClicked");
			}
		}
	}
}
