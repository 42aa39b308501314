namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;

    /// <summary>
    /// Logs a property access of a loaded object.
    /// </summary>
    internal interface IPropertyLogger
    {
        void BeginGet(string propertyName);

        void EndGet(object returnValue);

        void BeginSet(string propertyName, object propertyValue);

        void EndSet();

        void ReportException(Exception exception);
    }
}
