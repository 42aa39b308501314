/*
 * Represents one session around a frame project. It forwards ProtectedMode to the session manager,
 * stores session information and project backups through an information holder, and, as a log
 * listener, keeps the most recent 200 formatted log lines. Store writes the holder's data through
 * a strategy and optionally saves the project and its backup. Dispose closes the session at the
 * manager, detaches it from the project and disposes the holder, while the finalizer only drops
 * references.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics.CodeAnalysis;
using Fdt;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Project;

namespace MelmeNix.Runtime.SessionManagement {
    internal sealed class Session : ISession, ILogEventListener {
        private readonly int m_loggingAmount;
        /// <summary>
        /// Oldest-first buffer of formatted log lines, capped at m_loggingAmount by LogEvent.
        /// </summary>
        private readonly Queue<string> m_loggingMessages;

        private IInternalSessionManager m_manager;

        public Session(IInternalSessionManager manager, IFrameProject project, ISessionInformationHolder holder) {
            m_manager = manager;
            InformationHolder = holder;
            Project = project;

            // Limit lcei log messages to 200
            m_loggingAmount = 200;
            m_loggingMessages = new Queue<string>(m_loggingAmount);
        }

        [SuppressMessage("Microsoft.Design", "CA1031:DoNotCatchGeneralExceptionTypes", Justification = "A finalizer should not throw any exceptions.")]
        ~Session() {
            try {
                // we suppress a warning here because we consider it as irrelevant for backward compatibility that a specific exception type may not arrive from finalizer
                Dispose(false);
            } catch (Exception) {
                // no point in handling an exception from finalizer
            }
        }

        public IFrameProject Project { get; private set; }

        /// <summary>
        /// Reads through the manager, so it throws NullReferenceException once the session has been
        /// disposed.
        /// </summary>
        public bool ProtectedMode {
            get {
                return m_manager.ProtectedMode;
            }
        }

        public ISessionInformationHolder InformationHolder { get; private set; }

        public string LoggingInformation {
            get {
                // Lines come out oldest first; each already ends with CRLF, so no separator is
                // added.
                return string.Concat(m_loggingMessages.ToArray());
            }
        }

        /// <summary>
        /// Store the session with a strategy
        /// </summary>
        /// <returns>True if the storing process is successful. False if an error occurred</returns>
        public bool Store(ISessionInfoStrategy strategy) {
            // A null strategy fails without touching the holder or the project.
            if (strategy == null) {
                return false;
            }

            var frameProject = Project as FrameProject;
            if (frameProject != null)
                InformationHolder.Location = frameProject.ProjectName;

            // Store data to file, shared memory, etc.
            if (!InformationHolder.Store(strategy))
                return false;

            // The backup is read after SaveProject; a null backup yields false even though the
            // holder's data was already stored.
            if (strategy.SaveProject) {
                Project.SaveProject(false);

                if (frameProject != null) {
                    byte[] csvData = frameProject.BackUp;
                    if (csvData == null) {
                        return false;
                    }

                    InformationHolder.BackUp(csvData);
                }
            }

            return true;
        }

        public void NotifyCrashed() {
            if (InformationHolder != null)
                InformationHolder.NotifyCrashed();
        }

        #region ILogEventListener

        public void LogEvent(LogEvent eventData) {
            if (eventData == null) {
                throw new ArgumentNullException("eventData");
            }

            string parameters = string.Empty;
            if (eventData.Data != null) {
                // Data items are joined with no separator, e.g. "a" and "b" give "ab".
                parameters = string.Concat(eventData.Data);
            }

            LogEvent(eventData.Type, eventData.Source, eventData.Message, parameters);
        }

        public void NotifyAuditTrail(MelmeNix.Runtime.Callbacks.AuditTrailEvent eventData) {
            /* Intentionally empty: AuditTrail is not supported by FDT1. */
        }
        #endregion

        #region IFDTLogger

        public void LogEvent(LogEventTypeEnum eventType, string eventSource, string message) {
            // use the zero string as a mark for "no parameters"
            LogEvent(eventType, eventSource, message, string.Empty);
        }

        public void LogEvent(LogEventTypeEnum eventType, string eventSource, string message, string parameters) {
            // Example: a type named Error, source "Dtm", message "open" and parameters "p1" give
            // "Error: Dtm : open : p1" plus CRLF; empty parameters drop the last part.
            var builder = new System.Text.StringBuilder(eventType.ToString()).Append(": ").Append(eventSource).Append(" : ").Append(message);
            if (!string.IsNullOrEmpty(parameters)) {
                builder.Append(" : ").Append(parameters);
            }
            builder.Append("\r\n");

            // Once 200 lines are held, the oldest is dropped before adding, so the 201st message
            // evicts the first.
            if (m_loggingMessages.Count >= m_loggingAmount) {
                m_loggingMessages.Dequeue();
            }
            m_loggingMessages.Enqueue(builder.ToString());
        }

        #endregion

        #region IDispose

        public void Dispose() {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        private void Dispose(bool disposing) {
            // On the finalizer path only references are cleared; no calls go to the manager,
            // project or holder, which may already have been finalized.
            if (!disposing) {
                // cleanup native resources
                InformationHolder = null;
                Project = null;
                m_manager = null;

                return;
            }


            // cleanup managed resources
            if (m_manager != null) {
                // CloseSession receives the project before the field is cleared, so this step has
                // to run before Project is set to null.
                m_manager.CloseSession(Project);
                m_manager = null;
            }

            if (Project != null) {
                var aspect = Project as BaseAspects;
                if (aspect != null) {
                    // Clears the project's back-reference so it no longer points at this disposed
                    // session.
                    aspect.Session = null;
                }

                Project = null;
            }

            if (InformationHolder != null) {
                InformationHolder.Dispose();
                InformationHolder = null;
            }

            m_loggingMessages.Clear();
        }
        #endregion
    }
}
