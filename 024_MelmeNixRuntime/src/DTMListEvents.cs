using System;

#nullable enable

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Provides access to the events of the DTM List.
    /// </summary>
    public sealed class DTMListEvents : DTMProxyEvents, IDtmListEvents, IDtmProxyEvents
    {
        /// <summary>
        /// Called when a new dtm is added to the list
        /// </summary>
        public event DTMListAddedEventHandler? DTMAdded;

        /// <summary>
        /// Called when a dtm is removed from the list
        /// </summary>
        public event DTMListRemovedEventHandler? DTMRemoved;
        
        /// <summary>
        /// Called when the DTM Running changed
        /// </summary>
        public event DTMRunningChangedHandler? DTMRunningChanged;
        
        /// <summary>
        /// Adds list notices to those inherited from DTMProxyEvents. Each raiser follows the same
        /// copy, null check, call and log steps.
        /// </summary>
        public void OnDtmAdded(object sender, string dtmId)
        {
            var dtmAdded = DTMAdded;
            if (dtmAdded is null) return;
                
            try
            {
                // Handlers after one that throws are skipped. The exception is logged, and nothing
                // here undoes the list change that was reported.
                dtmAdded(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
        
        public void OnDtmRemoved(object sender, string dtmId)
        {
            var dtmRemoved = DTMRemoved;
            if (dtmRemoved is null) return;
                
            try
            {
                dtmRemoved(sender, dtmId);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
        
        /// <summary>
        /// The count is passed on as given. Nothing here checks it for zero or a negative value.
        /// </summary>
        public void OnDtmRunningChanged(object sender, int dtmCount)
        {
            var dtmRunningChanged = DTMRunningChanged;
            if (dtmRunningChanged is null) return;
                
            try
            {
                dtmRunningChanged(sender, dtmCount);
            }
            catch (Exception ex)
            {
                LogException(ex);
            }
        }
    }
}
