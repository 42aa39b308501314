namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// A DTM info builder was loaded.
    /// </summary>
    public class LoadDtmInformationLogEntry : LoadLogEntry
    {
    }
}
