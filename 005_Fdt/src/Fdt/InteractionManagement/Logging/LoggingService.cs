/*
 * Builds log entries for DTM loading events and hands out per-interactor loggers, all writing to
 * one LoggingQueue built from the configured sinks. The level is fixed at construction. When the
 * level is Disabled, or when no sink could be loaded and initialized, each Log method returns at
 * once and each Get...Logger returns null. Each entry carries the interactor id, assembly and
 * class names, and the service's level, and has InitializeContext called before it is queued.
 */
using System;
using System.Diagnostics.CodeAnalysis;
using Fdt.InteractionManagement.Logging.Exceptions;
using System.IO;
using System.Reflection;
using Fdt.InteractionManagement.Interactors.MethodInteractors;
using Fdt.InteractionManagement.Configuration;
using Fdt.InteractionManagement.Logging.LogEntries;
using Fdt.InteractionManagement.Logging.Loggers;
using Fdt.InteractionManagement.Logging.LogQueue;
using Fdt.InteractionManagement.Logging.Sinks;

namespace Fdt.InteractionManagement.Logging
{
    internal class LoggingService : ILoggingService
    {
        private readonly LogLevel _logLevel;
        private readonly ILoggingQueue _loggingQueue;

        internal LoggingService(InteractionManagerConfiguration configuration)
        {
            _logLevel = configuration.LogLevel;

            // Returning here leaves _loggingQueue null; every other member checks the level first,
            // and Dispose checks for null.
            if (_logLevel == LogLevel.Disabled)
            {
                return;
            }

            ILogSink[] logSinks = CreateLogSinks(configuration);
            // With no usable sink the level is forced to Disabled, yet a queue with an empty sink
            // list is still created below and later disposed.
            if (logSinks.Length == 0)
            {
                _logLevel = LogLevel.Disabled;
            }

            _loggingQueue = new LoggingQueue(logSinks);
        }

        public bool IsLoggingEnabled
        {
            get { return _logLevel != LogLevel.Disabled; }
        }

        public void LogLoadDtm(UInt32 interactorId, String assemblyName, String className)
        {
            if (_logLevel == LogLevel.Disabled)
            {
                return;
            }

            LoadDtmLogEntry loadDtmLogEntry = new LoadDtmLogEntry
            {
                AssemblyName = assemblyName,
                ClassName = className,
                InteractorId = interactorId,
                Level = _logLevel
            };
            // Called on the calling thread before the entry is queued; the queue's own thread
            // writes entries to the sinks later.
            loadDtmLogEntry.InitializeContext();

            _loggingQueue.AddEntryToQueue(loadDtmLogEntry);
        }


        public void LogLoadDtmInformation(UInt32 interactorId, String assemblyName, String className)
        {
            if (_logLevel == LogLevel.Disabled)
            {
                return;
            }

            LoadDtmInformationLogEntry loadDtmLogEntry = new LoadDtmInformationLogEntry
            {
                AssemblyName = assemblyName,
                ClassName = className,
                InteractorId = interactorId,
                Level = _logLevel
            };
            loadDtmLogEntry.InitializeContext();

            _loggingQueue.AddEntryToQueue(loadDtmLogEntry);
        }


        public void LogLoadDtmUi(UInt32 interactorId, String assemblyName, String className)
        {
            if (_logLevel == LogLevel.Disabled)
            {
                return;
            }

            LoadDtmUiLogEntry loadDtmUiLogEntry = new LoadDtmUiLogEntry
            {
                AssemblyName = assemblyName,
                ClassName = className,
                InteractorId = interactorId,
                Level = _logLevel
            };
            loadDtmUiLogEntry.InitializeContext();

            _loggingQueue.AddEntryToQueue(loadDtmUiLogEntry);
        }

        public void LogLoadStaticFunction(UInt32 interactorId, String assemblyName, String className)
        {
            if (_logLevel == LogLevel.Disabled)
            {
                return;
            }

            LoadStaticFunctionLogEntry loadStaticFunctionLogEntry = new LoadStaticFunctionLogEntry
            {
                AssemblyName = assemblyName,
                ClassName = className,
                InteractorId = interactorId,
                Level = _logLevel
            };
            loadStaticFunctionLogEntry.InitializeContext();

            _loggingQueue.AddEntryToQueue(loadStaticFunctionLogEntry);
        }

        public IMethodLogger GetMethodLogger(InvokeInteractorBase invokeInteractor)
        {
            // Null when disabled, so callers must cope with a missing logger; otherwise each call
            // creates a new MethodLogger that shares this service's queue and level.
            return _logLevel != LogLevel.Disabled ? new MethodLogger(_loggingQueue, _logLevel, invokeInteractor.InteractorId, invokeInteractor.InterfaceName) : null;
        }


        public IPropertyLogger GetPropertyLogger(InvokeInteractorBase invokeInteractor)
        {
            return _logLevel != LogLevel.Disabled ? new PropertyLogger(_loggingQueue, _logLevel, invokeInteractor.InteractorId, invokeInteractor.InterfaceName) : null;
        }


        public IEventLogger GetEventLogger(InvokeInteractorBase invokeInteractor)
        {
            // Like the other Get methods, this returns null when disabled rather than a no-op
            // logger.
            return _logLevel != LogLevel.Disabled ? new EventLogger(_loggingQueue, _logLevel, invokeInteractor.InteractorId, invokeInteractor.InterfaceName) : null;
        }


        public IAsyncMethodLogger GetAsyncMethodLogger(InvokeInteractorBase invokeInteractor)
        {
            return _logLevel != LogLevel.Disabled ? new AsyncMethodLogger(_loggingQueue, _logLevel, invokeInteractor.InteractorId, invokeInteractor.InterfaceName) : null;
        }


        /// <summary>
        /// Disposing the queue stops its worker thread and disposes the sinks it holds; when
        /// logging was disabled from configuration, there is no queue to dispose.
        /// </summary>
        public void Dispose()
        {
            if (_loggingQueue != null)
            {
                _loggingQueue.Dispose();
            }
        }

        /// <summary>
        /// Loads each configured sink by assembly path and class name and keeps only those that
        /// were created and initialized; a failure with one sink skips just that sink.
        /// </summary>
        [SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods")]
        private static ILogSink[] CreateLogSinks(InteractionManagerConfiguration configuration)
        {
            var loggers = new System.Collections.Generic.List<ILogSink>();

            if (configuration.LogSinks != null)
            {
                foreach (var logSinkInfo in configuration.LogSinks)
                {
                    try
                    {
                        var assemblyPath = InteractionManager.GetAssemblyPath(null, logSinkInfo.AssemblyInfo);

                        // LoadFrom takes the path resolved just above; an IOException from a
                        // missing or unreadable file is caught below.
                        var assembly = Assembly.LoadFrom(assemblyPath);
                        // CreateInstance returns null when the assembly has no type of that name,
                        // so such an entry is skipped; a type without a public parameterless
                        // constructor raises MissingMethodException, which is caught below.
                        ILogSink logSink = (ILogSink)assembly.CreateInstance(logSinkInfo.ClassName);

                        if (logSink != null)
                        {
                            try
                            {
                                // A sink is added only after Initialize succeeds with its own
                                // configuration; a LogSinkInitializeException drops it.
                                logSink.Initialize(logSinkInfo.Configuration);
                                loggers.Add(logSink);
                            }
                            catch (LogSinkInitializeException)
                            {
                                // No logging available
                            }
                        }
                    }
                    catch (InteractionManagerException)
                    {
                        // No logging available
                    }
                    catch (IOException)
                    {
                        // No logging available
                    }
                    catch (MissingMethodException)
                    {
                        // no initialize method available
                    }
                }
            }

            // An empty array when no sinks are configured or none survived, which the constructor
            // turns into Disabled.
            return loggers.ToArray();
        }
    }
}
