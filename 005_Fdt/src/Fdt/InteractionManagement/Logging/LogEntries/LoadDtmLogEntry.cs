namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// A DTM was loaded.
    /// </summary>
    public class LoadDtmLogEntry : LoadLogEntry
    {
    }
}
