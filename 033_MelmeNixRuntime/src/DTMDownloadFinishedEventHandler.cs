namespace MelmeNix.Runtime
{
    /// <summary>
    /// Represents a method that handles the event DTMDownloadFinished.
    /// </summary>
    /// <param name="sender">Sender of the event.</param>
    /// <param name="dtmId">Specifies the identifier of the DTM that sent the event.</param>
    /// <param name="success">Specifies whether the download was successful, or unsuccessful.</param>
    public delegate void DTMDownloadFinishedEventHandler(object sender, string dtmId, bool success);
}
