/*
 * Acts as the root object that owns the settings, the IoC container, the user and the logging
 * aspect, and hands out DTM catalogs and frame projects. Start must run once before the members
 * that call EnsureStarted, or those members throw. Start fills the container with the frame, its
 * settings, the environment, the catalog data and the FDT version factories, then builds the
 * frame-scope router. Catalogs are tracked through weak references so that OnCatalogUpdated can
 * reach the ones still alive. DisposeRequest clears the started state, raises Disposed and
 * disposes the container, after which those guarded members throw again.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using MelmeNix.DtmRuntime;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.ComponentImplementation.Catalog;
using MelmeNix.Runtime.ComponentImplementation.Project;
using MelmeNix.Runtime.FdtVersioning;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Creates runtime frames.
    /// </summary>
    public class RuntimeFrameFactory : IRuntimeFrameFactory
    {
        /// <summary>
        /// Creates a frame with the given settings (an XML configuration as <see cref="RuntimeFrameSettings"/> reads
        /// it; null or empty for the defaults). Call <see cref="IRuntimeFrame.Start"/> before any other member.
        /// </summary>
        public IRuntimeFrame CreateRuntimeFrame(string runtimeFrameConfig)
        {
            // The frame comes back unstarted: its constructor only reads the settings and creates
            // an empty container.
            return new RuntimeFrame(runtimeFrameConfig);
        }
    }

    /// <summary>
    /// The runtime frame: the root of the runtime's shared aspects (settings, user, logging and the IoC container
    /// with the FDT version runtimes' factories); gives out the DTM catalog and projects.
    /// </summary>
    public sealed class RuntimeFrame : BaseAspectsCore, IDtmRuntimeFrame, IRuntimeFrameFdt1, IDisposable
    {
        private readonly RuntimeFrameEvents events = new RuntimeFrameEvents();
        /// <summary>
        /// Weak references keep the frame from holding catalogs alive; dead entries are pruned
        /// whenever a catalog is added and whenever the catalogs are notified.
        /// </summary>
        private readonly List<WeakReference> catalogs = new List<WeakReference>();
        /// <summary>
        /// Every access to the catalogs list goes through this lock.
        /// </summary>
        private readonly object catalogsLock = new object();
        /// <summary>
        /// This is the environment given to Start, and it may be null; it is passed to each catalog
        /// from GetDTMCatalog.
        /// </summary>
        private IEnvironment environment;
        private DtmRuntimeFactoryFrameScopeRouter runtimeFactory;
        /// <summary>
        /// This flag is set only at the end of Start and cleared by DisposeRequest; EnsureStarted
        /// and DisposeRequest test it.
        /// </summary>
        private bool started;

        public RuntimeFrame(string runtimeFrameConfig)
        {
            // A null, empty or whitespace config such as " " becomes "<configuration/>", so every
            // setting read from it falls back to its default.
            Settings = new RuntimeFrameSettings(string.IsNullOrWhiteSpace(runtimeFrameConfig) ? "<configuration/>" : runtimeFrameConfig);
            IocContainer = new IocContainer();
        }

        public IRuntimeFactory RuntimeFactory
        {
            get
            {
                EnsureStarted();
                return runtimeFactory;
            }
        }

        public IRuntimeFactoryFdt1 RuntimeFactoryFdt1
        {
            get
            {
                EnsureStarted();
                // Unlike RuntimeFactory, which returns a field, this factory is resolved from the
                // container on each access.
                return IocContainer.Resolve<IRuntimeFactoryFdt1>();
            }
        }

        public UserInformation UserInfo
        {
            get { return UserInformation; }
            set { UserInformation = value; }
        }

        public IRuntimeFrameEvents Events
        {
            get { return events; }
        }

        /// <summary>
        /// Takes the caller's environment, user and log listener, registers the runtime's parts and loads the FDT
        /// version runtimes that the settings enable.
        /// </summary>
        public void Start(IEnvironment environment, UserInformation userInfo, ILogEventListener logEventListener)
        {
            // The user is checked before the started flag, so a null user throws
            // ArgumentNullException even on a frame that is already started.
            if (userInfo == null)
            {
                throw new ArgumentNullException("userInfo");
            }

            if (started)
            {
                throw new InvalidOperationException("The runtime frame is started already.");
            }

            this.environment = environment;
            UserInformation = userInfo;
            // Without a listener there is no logging aspect.
            EventLoggingAspect = logEventListener != null ? new EventLoggingAspect(logEventListener) : null;
            HartBasicAndFskInteroperabilityEnabled = Settings.GetSetting(DllSettingConstants.HartBasicAndFskInteroperabilityEnabled, false);

            // The frame is registered under both interfaces so that parts resolving either one get
            // this same instance.
            IocContainer.RegisterInstance<IBaseAspects>(this, false);
            IocContainer.RegisterInstance<IDtmRuntimeFrame>(this, false);
            IocContainer.RegisterInstance<IRuntimeFrameSettings>(Settings, false);
            if (environment != null)
            {
                IocContainer.RegisterInstance(environment, false);
            }

            IocContainer.RegisterInstance<IDtmCatalogData>(new DTMCatalogData(this), false);
            DtmRuntimeCommonFactory.RegisterTypeInModule(this);

            var factories = new DtmRuntimeFactories(this);
            IocContainer.RegisterInstance<IDtmRuntimeFactories>(factories, false);

            // One router instance is registered under two interfaces and is also what
            // RuntimeFactory returns.
            runtimeFactory = new DtmRuntimeFactoryFrameScopeRouter(this, factories.CreateFrameScopeFactories(this, this));
            IocContainer.RegisterInstance<IDtmRuntimeFactoryFrameScope>(runtimeFactory, true);
            IocContainer.RegisterInstance<IRuntimeFactory>(runtimeFactory, false);

            // If any step above throws, started stays false, and the guarded members keep
            // throwing.
            started = true;
            this.LogEvent(LogEventTypeEnum.Information, string.Format(CultureInfo.InvariantCulture, "Runtime frame started for user {0}.", userInfo.UserName));
        }

        /// <summary>Ends the frame: disposes its parts and raises Disposed.</summary>
        public void DisposeRequest(bool forced)
        {
            // Calls made before Start or after an earlier DisposeRequest do nothing; the forced
            // argument is not read.
            if (!started)
            {
                return;
            }

            // The flag is cleared before Disposed is raised, so a handler that calls a guarded
            // member gets InvalidOperationException.
            started = false;
            events.OnDisposed(this);
            IocContainer.Dispose();
        }

        public void Dispose()
        {
            DisposeRequest(true);
        }

        public IDTMCatalog GetDTMCatalog(DataAccessModeEnum requestedAccessMode, UserInformation userInformation, ILogEventListener logEventListener)
        {
            EnsureStarted();
            // A null user falls back to the frame's user, and each catalog gets a new GUID string
            // as its id.
            var catalog = new DtmCatalog(new UserScope(this, userInformation ?? UserInformation), this,
                GuidConverter.GuidToString(Guid.NewGuid()), environment, logEventListener);
            catalog.Load(requestedAccessMode);
            // A catalog is tracked only after Load returns; a Load that throws leaves it
            // untracked.
            lock (catalogsLock)
            {
                catalogs.RemoveAll(c => !c.IsAlive);
                catalogs.Add(new WeakReference(catalog));
            }

            return catalog;
        }

        public IDTMCatalog GetDTMCatalog(DataAccessModeEnum requestedAccessMode, ILogEventListener logEventListener)
        {
            return GetDTMCatalog(requestedAccessMode, UserInformation, logEventListener);
        }

        /// <summary>Creates a new project in the environment's project database.</summary>
        public IFrameProject CreateProject(string projectName, IEnvironment environment, UserInformation userInformation, ILogEventListener logEventListener)
        {
            EnsureStarted();
            // The arguments are checked before any project object is created; an empty name also
            // throws ArgumentNullException.
            CheckProjectArguments(projectName, environment);
            var project = new FrameProject(this, GuidConverter.GuidToString(Guid.NewGuid()));
            project.Initialize(this, userInformation ?? UserInformation, environment, logEventListener);
            project.Create(environment.Database, projectName);
            return project;
        }

        public IFrameProject CreateProject(string projectName, IEnvironment environment, ILogEventListener logEventListener)
        {
            return CreateProject(projectName, environment, UserInformation, logEventListener);
        }

        /// <summary>
        /// Opens a project of the environment's project database; null when other users hold it
        /// (<paramref name="competitiveUsers"/> names them).
        /// </summary>
        public IFrameProject OpenProject(string projectName, IEnvironment environment, DataAccessModeEnum requestedAccessMode, UserInformation userInformation, out UserInformation[] competitiveUsers, ILogEventListener logEventListener)
        {
            EnsureStarted();
            CheckProjectArguments(projectName, environment);
            var project = new FrameProject(this, GuidConverter.GuidToString(Guid.NewGuid()));
            project.Initialize(this, userInformation ?? UserInformation, environment, logEventListener);
            // When Open fails, the half-made project is disposed and null is returned;
            // competitiveUsers is whatever Open set.
            if (!project.Open(environment.Database, projectName, requestedAccessMode, out competitiveUsers))
            {
                project.DisposeRequest(true);
                return null;
            }

            return project;
        }

        public IFrameProject OpenProject(string projectName, IEnvironment environment, DataAccessModeEnum requestedAccessMode, out UserInformation[] competitiveUsers, ILogEventListener logEventListener)
        {
            return OpenProject(projectName, environment, requestedAccessMode, UserInformation, out competitiveUsers, logEventListener);
        }

        public void UpdateFdtSchemaPath(Uri schemataSourcePath)
        {
            EnsureStarted();
            ((IRuntimeFrameFdt1)IocContainer.Resolve<IRuntimeFactoryFdt1>()).UpdateFdtSchemaPath(schemataSourcePath);
        }

        public void RegisterPrivateInterface(Guid iid)
        {
            EnsureStarted();
            ((IRuntimeFrameFdt1)IocContainer.Resolve<IRuntimeFactoryFdt1>()).RegisterPrivateInterface(iid);
        }

        /// <summary>Tells the other catalog instances that one of them saved the catalog.</summary>
        internal void OnCatalogUpdated(string sourceInstance)
        {
            // Strong references are collected under the lock and the catalogs are notified after
            // it is released, so the lock is not held while catalogs run their handlers, and a
            // catalog added meanwhile does not change the list being iterated.
            List<DtmCatalog> open;
            lock (catalogsLock)
            {
                catalogs.RemoveAll(c => !c.IsAlive);
                open = new List<DtmCatalog>();
                foreach (var reference in catalogs)
                {
                    // The target can be collected between the IsAlive pruning and this read, so it
                    // may be null here.
                    var catalog = reference.Target as DtmCatalog;
                    if (catalog != null)
                    {
                        open.Add(catalog);
                    }
                }
            }

            foreach (var catalog in open)
            {
                // Every live catalog, the saving one included, receives the same sourceInstance.
                catalog.OnCatalogUpdated(sourceInstance);
            }
        }

        private static void CheckProjectArguments(string projectName, IEnvironment environment)
        {
            if (string.IsNullOrEmpty(projectName))
            {
                throw new ArgumentNullException("projectName");
            }

            if (environment == null)
            {
                throw new ArgumentNullException("environment");
            }
        }

        private void EnsureStarted()
        {
            if (!started)
            {
                throw new InvalidOperationException("The runtime frame is not started; call Start first.");
            }
        }

        /// <summary>The frame's aspects with the user a catalog is opened for.</summary>
        private sealed class UserScope : BaseAspectsCore
        {
            /// <summary>
            /// The frame's aspects come through the base constructor, and only the user is
            /// replaced.
            /// </summary>
            public UserScope(IBaseAspects frame, UserInformation userInformation)
                : base(frame)
            {
                UserInformation = userInformation;
            }
        }
    }
}
