namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// A DTM user interface was loaded.
    /// </summary>
    public class LoadDtmUiLogEntry : LoadLogEntry
    {
    }
}
