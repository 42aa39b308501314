/*
 * Declares the logging entry points of the interaction manager. Four calls record the loading of a
 * DTM, DTM information, DTM UI or static function, keyed by interactor id, assembly and class.
 * Four getters hand out the method, property, event and async-method loggers.
 */
using System;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Logging.Loggers;

namespace Fdt.InteractionManagement.Logging
{
    /// <summary>
    /// Logs the loading of objects and hands out the loggers of the method interactors.
    /// </summary>
    internal interface ILoggingService : IDisposable
    {
        bool IsLoggingEnabled { get; }

        void LogLoadDtm(UInt32 interactorId, String assemblyName, String className);

        void LogLoadDtmInformation(UInt32 interactorId, String assemblyName, String className);

        void LogLoadDtmUi(UInt32 interactorId, String assemblyName, String className);

        void LogLoadStaticFunction(UInt32 interactorId, String assemblyName, String className);

        /// <summary>
        /// Each getter takes the invoke interactor whose calls the returned logger records.
        /// </summary>
        IMethodLogger GetMethodLogger(InvokeInteractorBase invokeInteractor);

        IPropertyLogger GetPropertyLogger(InvokeInteractorBase invokeInteractor);

        IEventLogger GetEventLogger(InvokeInteractorBase invokeInteractor);

        IAsyncMethodLogger GetAsyncMethodLogger(InvokeInteractorBase invokeInteractor);
    }
}
