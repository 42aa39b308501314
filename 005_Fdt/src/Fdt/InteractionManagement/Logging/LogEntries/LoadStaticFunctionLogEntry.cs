namespace Fdt.InteractionManagement.Logging.LogEntries
{
    /// <summary>
    /// A static function was loaded.
    /// </summary>
    public class LoadStaticFunctionLogEntry : LoadLogEntry
    {
    }
}
