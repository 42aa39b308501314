/*
 * Presents ly's message box and progress UI as Fdt.Frame.Ui.IFrameUi in System.Windows enum types.
 * Each ShowMessageBox overload converts its button, icon and default-result arguments to the
 * Fdt.Frame.Ui enums with DataMapper.MapValue. It then calls ly's overload of the same arity and
 * maps ly's answer back to System.Windows.MessageBoxResult. ShowProgress passes its cancel
 * callback through CallbackAdapterFactory.aab and wraps what ly returns in a new
 * ProgressUiAdapter.
 */
using System;
using System.Windows;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt2Adapter
{
    internal partial class FrameUiAdapter : Fdt.Frame.Ui.IFrameUi
    {

        /// <summary>
        /// ly answers in Fdt.Frame.Ui terms, so its result is mapped back before returning, even
        /// for the text-only call.
        /// </summary>
        public MessageBoxResult ShowMessageBox(string text)
        {
            return DataMapper.MapValue<MessageBoxResult>(ly.ShowMessageBox(text));
        }

        public MessageBoxResult ShowMessageBox(string text, string caption)
        {
            return DataMapper.MapValue<MessageBoxResult>(ly.ShowMessageBox(text, caption));
        }

        public MessageBoxResult ShowMessageBox(string text, string caption, MessageBoxButton button)
        {
            return DataMapper.MapValue<MessageBoxResult>(ly.ShowMessageBox(text, caption, DataMapper.MapValue<Fdt.Frame.Ui.MessageBoxButton>(button)));
        }

        public MessageBoxResult ShowMessageBox(string text, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            return DataMapper.MapValue<MessageBoxResult>(ly.ShowMessageBox(text, caption, DataMapper.MapValue<Fdt.Frame.Ui.MessageBoxButton>(button), DataMapper.MapValue<Fdt.Frame.Ui.MessageBoxImage>(icon)));
        }

        public MessageBoxResult ShowMessageBox(string text, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
        {
            // Argument order is kept: each mapped value sits in the same position in the call to
            // ly as in this method's signature.
            return DataMapper.MapValue<MessageBoxResult>(ly.ShowMessageBox(text, caption, DataMapper.MapValue<Fdt.Frame.Ui.MessageBoxButton>(button), DataMapper.MapValue<Fdt.Frame.Ui.MessageBoxImage>(icon), DataMapper.MapValue<Fdt.Frame.Ui.MessageBoxResult>(defaultResult)));
        }

        public Fdt.Frame.Ui.IProgressUi ShowProgress(string caption, Fdt.Frame.Ui.CancelEventHandler cancelCallback)
        {
            return new ProgressUiAdapter(ly.ShowProgress(caption, CallbackAdapter.CallbackAdapterFactory.aab(cancelCallback)));
        }

        public void EndOpenDtmUi(IAsyncResult asyncResult)
        {
            ly.EndOpenDtmUi(asyncResult);
        }

        public void EndCloseDtmUi(IAsyncResult asyncResult)
        {
            ly.EndCloseDtmUi(asyncResult);
        }
    }
}
