namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    /// <summary>
    /// A delegate for handling events fired during DTM scan called.
    /// </summary>
    /// <param name="sender">sender of event.</param>
    /// <param name="dtmId">the DTM Id.</param>
    /// <param name="dtmVendorName">DTM vendor name.</param>
    internal delegate void DTMScanEventHandler(object sender, string dtmId, string dtmVendorName);
}
