/*
 * Holds the state that aspect objects share: configuration settings, an FDT validator, session
 * information, an event-logging aspect, user information, the current session and an IoC
 * container. A derived aspect is built either empty or from another BaseAspects, whose references
 * it takes over, so a family of aspects works against the same settings, container and
 * SessionInfo. The validator and session manager are created lazily on first use. Settings must be
 * supplied through InitializeRuntimeFrameSettings, and IocContainer must be set, before the
 * validator or StartChildProcess is used, or those calls hit a null reference.
 */
namespace MelmeNix.Runtime
{
    using System;
    using System.Diagnostics.CodeAnalysis;
    using ComponentImplementation.Utilities;
    using Fdt1Runtime.PlatformDependent;
    using Core;
    using MelmeNix.Runtime.SessionManagement;
    using System.Security.Principal;

    internal abstract class BaseAspects : MarshalByRefObject
    {
        internal const string TracingCategory = "fdtCONTAINER component";

        private FDTValidator _validator;
        private RuntimeFrameSettings _runtimeFrameSettings;
        private SessionInfo _sessionInfo;

        protected BaseAspects()
        {
            _sessionInfo = new SessionInfo();
        }

        protected BaseAspects(BaseAspects baseAspects)
        {
            if (baseAspects == null)
            {
                throw new ArgumentNullException("baseAspects");
            }

            InitBaseAspects(baseAspects);
        }

        public ISessionManager SessionManager
        {
            get
            {
                // The manager is created on the first read after UseSessions is turned on and is
                // kept in the shared SessionInfo, so aspects copied from this one get the same
                // manager. With sessions off, the stored value is returned, which is null unless a
                // manager was made earlier.
                if (_sessionInfo.UseSessions && _sessionInfo.SessionManager == null)
                {
                    _sessionInfo.SessionManager = new MelmeNix.Runtime.SessionManagement.SessionManager(this);
                }

                return _sessionInfo.SessionManager;
            }
        }

        internal UserInformation UserInformation { get; set; }

        internal EventLoggingAspect EventLoggingAspect { get; set; }

        internal ISession Session { get; set; }

        internal bool UseSessions
        {
            get
            {
                return _sessionInfo.UseSessions;
            }

            set
            {
                _sessionInfo.UseSessions = value;
            }
        }

        internal IocContainer IocContainer { get; set; }

        internal RuntimeFrameSettings Settings
        {
            get { return _runtimeFrameSettings; }
        }

        [SuppressMessage("Microsoft.Naming", "CA1709:IdentifiersShouldBeCasedCorrectly", MessageId = "FDT", Justification = "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
        protected virtual FDTValidator FDTValidator
        {
            get
            {
                // A null result from CreateFdtValidatorCore is stored but not treated as cached,
                // so a failed creation is retried on the next read.
                if (_validator != null)
                {
                    return _validator;
                }

                string schemaPath = this.Settings.FdtXmlSchemaPath;
                // Parsed by the bool GetSetting overload: "true" or "1" turns validation on, while
                // a missing or unparsable DoValidation key leaves it off.
                bool useValidation = this.Settings.GetSetting(@"configuration/appSettings/SchemaValidation/add[@key = ""DoValidation""]", false);

                _validator = this.CreateFdtValidatorCore(schemaPath, useValidation);
                return _validator;
            }
        }
        internal Fdt.Frame.TraceEventType GetFdt2TraceLevel(Fdt.Frame.TraceEventType defaultLevel)
        {
            string stringSetting = Settings.GetSetting(@"configuration/appSettings/settings/add[@key = ""Fdt2TraceLevel""]");
            int intValue;
            // Only numeric text is accepted here, and it is cast straight to the enum: "4" gives
            // (TraceEventType)4, while a name such as "Warning" or a missing key yields
            // defaultLevel.
            if (int.TryParse(stringSetting, out intValue))
            {
                return (Fdt.Frame.TraceEventType)intValue;
            }

            return defaultLevel;
        }

        internal void LogSessionInformation(ISessionInfoStrategy strategy)
        {
            var session = this.Session;
            if (session != null)
            {
                session.Store(strategy);
            }
        }

        internal virtual FDTValidator CreateFdtValidatorCore(string schemaPath, bool withValidation)
        {
            try
            {
                IPlatformFactory platformFactory = IocContainer.Resolve<IPlatformFactory>();
                return new FDTValidator(schemaPath, withValidation, platformFactory.ComFactory);
            }
            catch (Exception e)
            {
                // Any exception while resolving the factory or constructing the validator is
                // logged as an error, with the exception passed as data, and becomes a null result
                // instead of propagating.
                string message = string.Format("Create FDTValidator failed: {0}.", e.Message);
                LogEvent(LogEventTypeEnum.error, message, new object[] { e });
                return null;
            }
        }

        protected void InitializeRuntimeFrameSettings(RuntimeFrameSettings runtimeFrameSettings)
        {
            if (runtimeFrameSettings == null)
            {
                throw new ArgumentNullException("runtimeFrameSettings");
            }

            _runtimeFrameSettings = runtimeFrameSettings;
        }

        protected virtual void LogEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            // Without an event-logging aspect nothing is logged, and the current session does not
            // receive the event either.
            if (EventLoggingAspect == null)
            {
                return;
            }

            var eventData = new LogEvent { Type = eventType, Source = TracingCategory, Message = message, Data = parameters };
            EventLoggingAspect.LogEvent(eventData);

            // The session receives the same LogEvent object; the overload below only reaches the
            // event-logging aspect.
            if (Session != null)
            {
                Session.LogEvent(eventData);
            }
        }

        protected virtual void LogEvent(LogEvent eventData)
        {
            if (EventLoggingAspect == null)
            {
                return;
            }

            EventLoggingAspect.LogEvent(eventData);
        }

        /// <summary>
        /// Starts a new child process.
        /// </summary>
        /// <param name="startInfo">Information about the process to start.</param>
        /// <returns>Returns the started process.</returns>
        protected System.Diagnostics.Process StartChildProcess(System.Diagnostics.ProcessStartInfo startInfo)
        {
            System.Diagnostics.Process child = System.Diagnostics.Process.Start(startInfo);

            // The child is registered only after it has started, and only if the container
            // resolves a manager; otherwise it is returned untracked.
            var childManager = this.IocContainer.Resolve<Fdt.ClrExtension.IChildProcessManager>();
            if (childManager != null)
            {
                childManager.RegisterChildProcess(child);
            }

            return child;
        }

        private void InitBaseAspects(BaseAspects baseAspects)
        {
            if (baseAspects == null)
            {
                throw new ArgumentNullException("baseAspects");
            }

            // References are copied, not cloned. _sessionInfo is the same object, so changing
            // UseSessions or creating the session manager through one aspect is seen by every
            // aspect built from it. _validator is taken as it stands, so while it is still null
            // each aspect creates its own.
            _validator = baseAspects._validator;
            _sessionInfo = baseAspects._sessionInfo;
            _runtimeFrameSettings = baseAspects._runtimeFrameSettings;
            this.EventLoggingAspect = baseAspects.EventLoggingAspect;
            this.UserInformation = baseAspects.UserInformation;
            this.Session = baseAspects.Session;
            this.IocContainer = baseAspects.IocContainer;
        }

        internal sealed class SessionInfo : MarshalByRefObject
        {
            internal ISessionManager SessionManager { get; set; }

            internal bool UseSessions { get; set; }
        }
    }
}
