/*
 * Forwards frame UI calls to m_fdt3FrameUi. On the way in, DataMapper.MapValue converts this
 * library's message-box enums to the System.Windows ones. On the way out, it maps the result back
 * to MessageBoxResult. ShowProgress wraps both the cancel handler and the returned progress
 * object. The End methods pass the IAsyncResult through unchanged.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using MelmeNix.DtmInterop.FdtAdapter.CallbackAdapter;

using Fdt.Frame.Ui;
using Fdt.Versioning;
using CultureInfo = System.Globalization.CultureInfo;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3FrameUiAdapter : IFrameUi
	{
		/// <summary>
		/// The shorter overloads pass only the arguments given, leaving the missing ones to the
		/// wrapped UI's own overloads.
		/// </summary>
		public MessageBoxResult ShowMessageBox(string messageBoxText)
		{
			return DataMapper.MapValue<MessageBoxResult>(m_fdt3FrameUi.ShowMessageBox(messageBoxText));
		}

		public MessageBoxResult ShowMessageBox(string messageBoxText, string caption)
		{
			return DataMapper.MapValue<MessageBoxResult>(m_fdt3FrameUi.ShowMessageBox(messageBoxText, caption));
		}

		public MessageBoxResult ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button)
		{
			return DataMapper.MapValue<MessageBoxResult>(m_fdt3FrameUi.ShowMessageBox(messageBoxText, caption, DataMapper.MapValue<System.Windows.MessageBoxButton>(button)));
		}

		public MessageBoxResult ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon)
		{
			return DataMapper.MapValue<MessageBoxResult>(m_fdt3FrameUi.ShowMessageBox(messageBoxText, caption, DataMapper.MapValue<System.Windows.MessageBoxButton>(button), DataMapper.MapValue<System.Windows.MessageBoxImage>(icon)));
		}

		public MessageBoxResult ShowMessageBox(string messageBoxText, string caption, MessageBoxButton button, MessageBoxImage icon, MessageBoxResult defaultResult)
		{
			// Each input is converted separately. defaultResult goes through the same enum mapping
			// as the return value, in the opposite direction.
			return DataMapper.MapValue<MessageBoxResult>(m_fdt3FrameUi.ShowMessageBox(messageBoxText, caption, DataMapper.MapValue<System.Windows.MessageBoxButton>(button), DataMapper.MapValue<System.Windows.MessageBoxImage>(icon), DataMapper.MapValue<System.Windows.MessageBoxResult>(defaultResult)));
		}

		public IProgressUi ShowProgress(string message, CancelEventHandler cancelEventhandler)
		{
			// The caller's handler goes through CallbackAdapterFactory.Wrap before it reaches the
			// wrapped UI. Every call returns a new Fdt3ProgressUiAdapter.
			return new Fdt3ProgressUiAdapter(m_fdt3FrameUi.ShowProgress(message, CallbackAdapterFactory.Wrap(cancelEventhandler)));
		}

		public void EndOpenDtmUi(IAsyncResult ar)
		{
			m_fdt3FrameUi.EndOpenDtmUi(ar);
		}

		public void EndCloseDtmUi(IAsyncResult ar)
		{
			m_fdt3FrameUi.EndCloseDtmUi(ar);
		}
	}
}
