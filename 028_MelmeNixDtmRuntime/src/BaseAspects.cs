using System;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.DtmRuntime
{
    /// <summary>
    /// Shared state of the runtime's components: each object is made with the aspects of the object that owns it
    /// and takes over its IoC container, settings, user and logging. The core (<c>BaseAspectsCore</c>) and the
    /// FDT version runtimes (<c>BaseAspectsFdt1/2/3</c>) derive their own base classes from it.
    /// </summary>
    public abstract class BaseAspects : MarshalByRefObject, IBaseAspects
    {
        /// <summary>
        /// When true, HART (basic) and HART FSK are treated as one protocol when matching devices and channels.
        /// Set from the setting <see cref="DllSettingConstants.HartBasicAndFskInteroperabilityEnabled"/> when the
        /// runtime frame starts.
        /// </summary>
        public static bool HartBasicAndFskInteroperabilityEnabled { get; set; }

        /// <summary>For the root object (the runtime frame) that owns the aspects.</summary>
        protected BaseAspects()
        {
        }

        protected BaseAspects(IBaseAspects baseAspects)
        {
            if (baseAspects == null)
            {
                throw new ArgumentNullException("baseAspects");
            }

            IocContainer = baseAspects.IocContainer;
            Settings = baseAspects.Settings;
            UserInformation = baseAspects.UserInformation;
            EventLoggingAspect = baseAspects.EventLoggingAspect;
        }

        public IIocContainer IocContainer { get; protected set; }

        public IRuntimeFrameSettings Settings { get; protected set; }

        public UserInformation UserInformation { get; protected set; }

        public IEventLoggingAspect EventLoggingAspect { get; protected set; }

        /// <summary>Tracing category of the log events this object writes.</summary>
        protected virtual string LogSource
        {
            get { return GetType().Name; }
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        protected virtual void LogEvent(LogEventTypeEnum eventType, string message, params object[] parameters)
        {
            // Nothing is logged when no logging aspect is set.
            if (EventLoggingAspect == null)
            {
                return;
            }

            EventLoggingAspect.LogEvent(new LogEvent { Type = eventType, Source = LogSource, Message = message, Data = parameters });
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

            // Registration happens after the start, so a failing Resolve leaves a started but
            // untracked process.
            var childManager = this.IocContainer.Resolve<Fdt.ClrExtension.IChildProcessManager>();
            if (childManager != null)
            {
                childManager.RegisterChildProcess(child);
            }

            return child;
        }
    }
}
