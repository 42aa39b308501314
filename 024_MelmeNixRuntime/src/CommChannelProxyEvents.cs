using System;

#nullable enable

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides access to the comm server channel events within the devices DTM.
    /// </summary>
    public sealed class CommChannelProxyEvents : BaseEvents, ICommChannelProxyEvents
    {
        /// <summary>
        /// Raised when the active io function of a dtm connected to current comm channel changes.
        /// </summary>
        public event DTMChannelFunctionChangedEventHandler? DTMChannelFunctionChanged;

        public void OnDtmChannelFunctionChanged(object sender, string dtmId, string channelPath)
        {
            // Copy the delegate first so that a handler detaching on another thread between the
            // check and the call can't leave a null to invoke.
            var dtmChannelFunctionChanged = DTMChannelFunctionChanged;
            if (dtmChannelFunctionChanged is null) return;
                
            try
            {
                // If a handler throws, the handlers after it are skipped and the exception is
                // logged rather than passed to the caller.
                dtmChannelFunctionChanged(sender, dtmId, channelPath);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
    }
}
