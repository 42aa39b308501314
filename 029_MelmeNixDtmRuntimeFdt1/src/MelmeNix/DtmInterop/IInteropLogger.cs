using System;

namespace MelmeNix.DtmInterop
{
    /// <summary>
    /// Logs the traffic of the interop between FDT 1.2 and FDT 2 communication (optional: the host registers one in the
    /// IoC container to trace it).
    /// </summary>
    public interface IInteropLogger
    {
        void LogInfo(string message);

        void LogXml(string title, string xml);

        void LogDataType<T>(string title, T fdtDatatype);

        void LogException(Exception exception);
    }
}
