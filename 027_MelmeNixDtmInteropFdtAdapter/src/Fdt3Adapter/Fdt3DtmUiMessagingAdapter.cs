/*
 * Adapts the UI messaging object in m_fdt3DtmUiMessaging. The private On methods raise this
 * adapter's own events, and cancellation passes straight through to the wrapped object.
 */
using System;
using MelmeNix.DtmInterop.FdtAdapter.AsyncPatternAdapter;
using Fdt.Dtm;

namespace MelmeNix.DtmInterop.FdtAdapter.Fdt3Adapter
{
	internal partial class Fdt3DtmUiMessagingAdapter : IDtmUiMessaging
	{
		/// <summary>
		/// Invokes the handler only when one is subscribed, so raising with no subscribers does
		/// nothing.
		/// </summary>
		private void OnDeviceChanged()
		{
			if(m_deviceChangedEvent != null)
				m_deviceChangedEvent();
		}

		private void OnDtmClose()
		{
			if(m_dtmCloseEvent != null)
				m_dtmCloseEvent();
		}

		public void CancelSendMessages(IAsyncResult ar)
		{
			m_fdt3DtmUiMessaging.CancelSendMessages(ar);
		}

		private FdtMessageTypesCache CreateUiMessageTypes()
		{
			return new FdtMessageTypesCache(this.UiMessageTypes);
		}
	}
}
