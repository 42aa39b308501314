namespace Fdt.InteractionManagement.Logging.LogEntries
{
    using Fdt.InteractionManagement.Logging.ParameterInfos;

    /// <summary>
    /// A callback of an asynchronous call (completion, progress, abort or subscription) was
    /// delivered on the invocation thread.
    /// </summary>
    public class CallbackLogEntry : LogEntry
    {
        public string CallbackName { get; set; }

        public IParameterInfo Parameter { get; set; }
    }
}
