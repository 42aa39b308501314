namespace MelmeNix.Runtime
{
    /// <summary>
    /// Events of the DtmList.
    /// </summary>
    public interface IDtmListEvents : IDtmProxyEvents
    {
        /// <summary>
        /// Occurs when a Dtm is added to the DtmList.
        /// </summary>
        event DTMListAddedEventHandler DTMAdded;

        /// <summary>
        /// Occurs when a Dtm is removed from the DtmList.
        /// </summary>
        event DTMListRemovedEventHandler DTMRemoved;

        /// <summary>
        /// Occurs when the <see cref="IDTMProxy.DTMState"/> of a Dtm is changed. It is triggered on processable states only (not on DTMStateDead)
        /// A processable state is always the state after the 10 percent progress for the state arrival.
        /// E.g. for the states DTMStateOfflineDownloading data will get valid at Percent == 10. At 100 percent point for loosing the state
        /// DTMStateDownloadParameters which is also the same as entering the requested state DTMStateOffline is already over. The data is
        /// than valid.
        /// The percentage value symbolizes the remaining percentage the state must be available (not how fast the requested operation
        /// is progressing in detail).
        /// 
        /// This event does not take place when the DTMState of a Dtm reaches DTMStateDead!
        /// </summary>
        event DTMRunningChangedHandler DTMRunningChanged;
    }
}
