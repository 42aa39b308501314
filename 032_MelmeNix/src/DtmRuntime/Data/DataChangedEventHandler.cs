namespace MelmeNix.DtmRuntime.Data
{
    /// <summary>
    /// parameter names the item that changed.
    /// </summary>
    public delegate void DataChangedEventHandler(object sender, string parameter);
}
