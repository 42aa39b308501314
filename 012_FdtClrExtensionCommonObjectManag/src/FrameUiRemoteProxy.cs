/*
 * Implements IFrameUi by handing each call to RemoteProxyBase helpers under the interface member's
 * name. Message boxes and ShowProgress are synchronous and return their result directly, while
 * opening, closing and modally opening a DTM UI each use a Begin call that returns an IAsyncResult
 * and an End call that takes it back. None of these operations has a Cancel member or a progress
 * callback here.
 */
using System;
using System.Windows;
using Fdt.Frame.Ui;
using Fdt.Dtm.Functions;
using Fdt.ClrExtension.Common.Messages;
using Fdt.ClrExtension.Common.ObjectManagement.Interfaces;
using Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies.Internal;

namespace Fdt.ClrExtension.Common.ObjectManagement.RemoteProxies
{
    internal class FrameUiRemoteProxy : RemoteProxyBase, IFrameUi
    {
        #region Constructor

        public FrameUiRemoteProxy(ObjectReference objectReference, IManagedObjectTable managedObjectTable, IGenericInvocation remoteInvocation)
            : base(objectReference, managedObjectTable, remoteInvocation)
        {
        }

        #endregion

        #region IFrameUi Public Methods

        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText)
        {
            // All five overloads use the same name "ShowMessageBox"; only the generic argument
            // list, from one string up to all five parameters, tells them apart.
            return InvokeSynchroneousMethod<MessageBoxResult, string>("ShowMessageBox", messageBoxText);
        }
        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption)
        {
            return InvokeSynchroneousMethod<MessageBoxResult, string, string>("ShowMessageBox", messageBoxText, caption);
        }
        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button)
        {
            return InvokeSynchroneousMethod<MessageBoxResult, string, string, MessageBoxButton>("ShowMessageBox", messageBoxText, caption, button);
        }
        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            return InvokeSynchroneousMethod<MessageBoxResult, string, string, MessageBoxButton, MessageBoxImage>("ShowMessageBox", messageBoxText, caption, button, icon);
        }
        MessageBoxResult IFrameUi.ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
        {
            return InvokeSynchroneousMethod<MessageBoxResult, string, string, MessageBoxButton, MessageBoxImage, MessageBoxResult>("ShowMessageBox", messageBoxText, caption, button, icon, defaultResult);
        }

        IProgressUi IFrameUi.ShowProgress(string message, CancelEventHandler cancelCallback)
        {
            // The cancel handler is passed along as an ordinary argument of type
            // CancelEventHandler.
            return InvokeSynchroneousMethod<IProgressUi, string, CancelEventHandler>("ShowProgress", message, cancelCallback);
        }

        // OpenDtmUi
        IAsyncResult IFrameUi.BeginOpenDtmUi(UiFunction function, AsyncCallback callback, object asyncState)
        {
            // The single type argument is the request type; with no progress callback the helper
            // gets only the argument, callback and state.
            return InvokeBeginAsyncMethod<UiFunction>("BeginOpenDtmUi", function, callback, asyncState);
        }
        void IFrameUi.EndOpenDtmUi(IAsyncResult asyncResult)
        {
            // Uses the Void variant because EndOpenDtmUi returns nothing, unlike
            // EndOpenDtmUiModal, which yields a FunctionResult.
            InvokeEndAsyncMethodVoid("EndOpenDtmUi", asyncResult);
        }

        // CloseDtmUi
        IAsyncResult IFrameUi.BeginCloseDtmUi(InvokeId invokeId, AsyncCallback callback, object asyncState)
        {
            // Takes an InvokeId rather than a UiFunction, so the UI to close is named by its id.
            return InvokeBeginAsyncMethod<InvokeId>("BeginCloseDtmUi", invokeId, callback, asyncState);
        }
        void IFrameUi.EndCloseDtmUi(IAsyncResult asyncResult)
        {
            InvokeEndAsyncMethodVoid("EndCloseDtmUi", asyncResult);
        }

        // OpenDtmUiModal
        IAsyncResult IFrameUi.BeginOpenDtmUiModal(UiFunction function, AsyncCallback callback, object asyncState)
        {
            return InvokeBeginAsyncMethod<UiFunction>("BeginOpenDtmUiModal", function, callback, asyncState);
        }
        FunctionResult IFrameUi.EndOpenDtmUiModal(IAsyncResult asyncResult)
        {
            return InvokeEndAsyncMethod<FunctionResult>("EndOpenDtmUiModal", asyncResult);
        }
        #endregion
    }
}
