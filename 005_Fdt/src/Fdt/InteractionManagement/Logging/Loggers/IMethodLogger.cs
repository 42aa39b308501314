namespace Fdt.InteractionManagement.Logging.Loggers
{
    using System;

    /// <summary>
    /// Logs a method call of a loaded object.
    /// </summary>
    internal interface IMethodLogger
    {
        void BeginMethod(string methodName, params object[] parameters);

        void EndMethod();

        void EndMethod(object returnValue);

        void EndMethod(object returnValue, params object[] outParams);

        void ReportException(Exception exception);
    }
}
