#pragma warning disable 1634, 1691, 0419, 1570

#region Using Directives

using System;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using System.Text;
using System.Threading;
using Fdt.InteractionManagement.Configuration;
using Fdt.InteractionManagement.Interactors;
using Fdt.InteractionManagement.InvocationThreads;
using Fdt.InteractionManagement.Logging;
using Fdt.InteractionManagement.Utilities;
using Fdt.ClrExtension;
using Fdt.Deployment;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using Fdt.Dtm.Ui;

#endregion

namespace Fdt.InteractionManagement
{
    /// <summary>
    /// Implements a simple <see cref="IInteractionManager">IInteractionManager</see> class.
    /// </summary>
    public sealed class InteractionManager : IDisposable, IInteractionManager
    {
        #region Constants

        /// <summary>
        /// Constant to represent the Subdirectory for user interfaces.
        /// </summary>
        private const string UserInterfacesFolderName = "UserInterfaces";

        #endregion

        #region Fields


        /// <summary>
        /// Provides identifiers for logging.
        /// </summary>
        private InteractionIdGenerator _interactionIdGenerator;

        /// <summary>
        /// Provides logging.
        /// </summary>
        private ILoggingService _loggingService;

        /// <summary>
        /// Watchdog for all <code>InvokeJobHandler</code> instances.
        /// </summary>
        private InvokeJobHandlerWatchdog _jobHandlerWatchdog;

        /// <summary>
        /// Global GUI invoke handler.
        /// </summary>
        private InvokeJobHandler _globalJobHandler;

        /// <summary>
        /// Configuration.
        /// </summary>
        private InteractionManagerConfiguration _configuration;

        /// <summary>
        /// Id of the user interface thread.
        /// </summary>
        private int? _uiThreadId;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the <see cref="InteractionManager">InteractionManager</see> class.
        /// </summary>
        public InteractionManager()
            : this(LoadConfiguration())
        {
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="InteractionManager">InteractionManager</see> class.
        /// </summary>
        /// <param name="configuration">Configuration for this instance of <see cref="InteractionManager">InteractionManager</see> class.</param>
        public InteractionManager(InteractionManagerConfiguration configuration)
        {
            // Logging, id generation and the watchdog are created for every configuration; only
            // the shared-thread mode gets one global job handler up front, and CreateJobHandler
            // relies on it being non-null in that mode.
            _configuration = configuration;
            _interactionIdGenerator = new InteractionIdGenerator();
            _loggingService = new LoggingService(_configuration);
            _jobHandlerWatchdog = new InvokeJobHandlerWatchdog();
            if (_configuration.InvocationThreadConfiguration == InvocationThreadConfiguration.SharedThread)
            {
                // The second argument is false here and true for the per-object handlers in
                // CreateJobHandler, so it tells the two kinds of handler apart; this single
                // handler serves every interactor loaded by this manager.
                _globalJobHandler = new InvokeJobHandler(_jobHandlerWatchdog, false);
            }

        }

        #endregion

        #region Methods

        /// <summary>
        /// Dispose resources.
        /// </summary>
        public void Dispose()
        {
            // The global handler goes first, then logging, then the watchdog that every job
            // handler was given. Each field is set to null so a second Dispose call does nothing.
            if (this._globalJobHandler != null)
            {
                this._globalJobHandler.Dispose();
                this._globalJobHandler = null;
            }

            if (this._loggingService != null)
            {
                this._loggingService.Dispose();
                this._loggingService = null;
            }

            if (this._jobHandlerWatchdog != null) {
                this._jobHandlerWatchdog.Dispose();
                this._jobHandlerWatchdog = null;
            }
        }

        /// <summary>
        /// Initialize the InteractionManager instance.
        /// </summary>
        /// <param name="uiThread">Specifies the InteractionManager runs on user interface thread.</param>
        public void Initialize(bool uiThread)
        {
            // When uiThread is false the id stays null, and every InfrastructureService created
            // afterwards receives null. Calls made before Initialize also receive null.
            if (uiThread)
            {
                this._uiThreadId = Thread.CurrentThread.ManagedThreadId;
            }
        }

        /// <summary>
        /// Loads a DTM as <see cref="IDtm">IDtm</see>.
        /// </summary>
        /// <param name="dtmRootPath">Overrides the path to the DTM in the schema of the PC.</param>
        /// <param name="dtmRef">Information about the DTM.</param>
        /// <returns>Returns a <see cref="IDtm">IDtm</see>.</returns>
        Fdt.Dtm.IDtm IInteractionManager.LoadDtm(string dtmRootPath, DynamicClassReference dtmRef)
        {
            if (dtmRef == null)
            {
                throw new ArgumentNullException("dtmRef");
            }

            // Both helpers throw when they cannot resolve the path: GetAssemblyPath throws
            // FileNotFoundException if the file does not exist, so the load never reaches
            // Assembly.LoadFrom with a missing file.
            string pathRoot = InteractionManager.GetPathRoot(dtmRootPath, dtmRef.AssemblyInfo);
            string assemblyPath = InteractionManager.GetAssemblyPath(pathRoot, dtmRef.AssemblyInfo);

            IDtm dtm = InteractionManager.CreateFdtObject<IDtm>(assemblyPath, dtmRef.ClassName);

            // A null result means the class was not found in the assembly or does not implement
            // IDtm; CreateFdtObject returns null in both cases instead of throwing.
            if (dtm == null)
            {
                string error = string.Format(
                    CultureInfo.InvariantCulture,
                    InteractionManagerResource.InvalidOperationExceptionDtmCouldNotBeLoadedBasedOnSpecifiedInfo,
                    assemblyPath,
                    dtmRef.ClassName);
                throw new InvalidOperationException(error);
            }

            // The job handler is created only after the DTM instance is known to be valid, so a
            // failed load never increments the shared handler's reference counter or starts a
            // per-object handler.
            IInvokeJobHandler invokeJobHandler = this.CreateJobHandler();
            InfrastructureService infrastructureService = new InfrastructureService(_loggingService, _interactionIdGenerator, invokeJobHandler, _uiThreadId);
            InteractorBase result = InteractorFactory.CreateInteractor(dtm, typeof(IDtm), infrastructureService, null);
            if (_loggingService.IsLoggingEnabled)
            {
                _loggingService.LogLoadDtm(result.InteractorId, dtmRef.AssemblyInfo.Name, dtmRef.ClassName);
            }

            // The interactor is a proxy that implements IDtm itself, so the caller receives the
            // wrapper and never the raw DTM object; the cast through object is needed because
            // InteractorBase is not statically an IDtm.
            return (IDtm)(object)result;
        }

        /// <summary>
        /// Loads a DTM as <see cref="IDtmInfoBuilder">IDtmInfoBuilder</see>.
        /// </summary>
        /// <param name="dtmRootPath">Overrides the path to the DTM in the schema of the PC.</param>
        /// <param name="dtmInfoRef">Information about the DTM.</param>
        /// <returns>Returns a <see cref="IDtmInfoBuilder">IDtmInfoBuilder</see>.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope")]
        Fdt.Dtm.IDtmInfoBuilder IInteractionManager.LoadDtmInfoBuilder(string dtmRootPath, DynamicClassReference dtmInfoRef)
        {
            if (dtmInfoRef == null)
            {
                throw new ArgumentNullException("dtmInfoRef");
            }

            string pathRoot = InteractionManager.GetPathRoot(dtmRootPath, dtmInfoRef.AssemblyInfo);
            string assemblyPath = InteractionManager.GetAssemblyPath(pathRoot, dtmInfoRef.AssemblyInfo);

            IDtmInfoBuilder dtmInfoBuilder = InteractionManager.CreateFdtObject<IDtmInfoBuilder>(assemblyPath, dtmInfoRef.ClassName);

            if (dtmInfoBuilder == null)
            {
                string error = string.Format(
                    CultureInfo.InvariantCulture,
                    InteractionManagerResource.InvalidOperationExceptionDtmCouldNotBeLoadedBasedOnSpecifiedInfo,
                    assemblyPath,
                    dtmInfoRef.ClassName);
                throw new InvalidOperationException(error);
            }

            // Same order as LoadDtm: validate the instance, then take a job handler reference,
            // then wrap and log.
            IInvokeJobHandler invokeJobHandler = this.CreateJobHandler();
            InfrastructureService infrastructureService = new InfrastructureService(_loggingService, _interactionIdGenerator, invokeJobHandler, _uiThreadId);
            InteractorBase result = InteractorFactory.CreateInteractor(dtmInfoBuilder, typeof(IDtmInfoBuilder), infrastructureService, null);
            if (_loggingService.IsLoggingEnabled)
            {
                _loggingService.LogLoadDtmInformation(result.InteractorId, dtmInfoRef.AssemblyInfo.Name, dtmInfoRef.ClassName);
            }

            return (IDtmInfoBuilder)(object)result;
        }

        /// <summary>
        /// Loads an <see cref="IDtmUiFunction">IDtmUiFunction</see>.
        /// </summary>
        /// <param name="dtmRootPath">Overrides the path to the DTM in the schema of the PC.</param>
        /// <param name="assemblyInfo">Assembly information of the UiFunction.</param>
        /// <param name="uiFunctionInfo">UiFunction information describing the UiFunction to load.</param>
        /// <returns>An instance of type <see cref="IDtmUiFunction">IDtmUiFunction</see>.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope")]
        Fdt.Dtm.Ui.IDtmUiFunction IInteractionManager.LoadDtmUiFunction(string dtmRootPath, AssemblyInfo assemblyInfo, UiFunctionInfo uiFunctionInfo)
        {
            if (assemblyInfo == null)
            {
                throw new ArgumentNullException("assemblyInfo");
            }

            if (uiFunctionInfo == null)
            {
                throw new ArgumentNullException("uiFunctionInfo");
            }

            // Throws NotSupportedException for UiFunctionInfo subtypes other than control, app and
            // command function info.
            string className = InteractionManager.GetClassName(uiFunctionInfo);

            return LoadDtmUiFunction(dtmRootPath, assemblyInfo, className);
        }

        /// <summary>
        /// Loads the UI function class <paramref name="className"/> of a DTM UI assembly and wraps it
        /// in its interactor.
        /// </summary>
        private IDtmUiFunction LoadDtmUiFunction(string dtmRootPath, AssemblyInfo assemblyInfo, string className)
        {
            string pathRoot;
            // A rooted dtmRootPath is used as is. GetPathRoot makes the same check, so this branch
            // only skips its 64-bit platform check for UI assemblies given an absolute root.
            if (!string.IsNullOrEmpty(dtmRootPath) && Path.IsPathRooted(dtmRootPath))
            {
                pathRoot = dtmRootPath;
            }
            else
            {
                pathRoot = InteractionManager.GetPathRoot(dtmRootPath, assemblyInfo);
            }


            // Unlike GetAssemblyPath, this returns an empty string instead of throwing when the
            // file is not found, so CreateFdtObject receives the empty path and Assembly.LoadFrom
            // raises the error.
            string assemblyPath = InteractionManager.GetDtmUiAssemblyPath(pathRoot, assemblyInfo);

            IDtmUiFunction dtmUiFunction = InteractionManager.CreateFdtObject<IDtmUiFunction>(assemblyPath, className);

            if (dtmUiFunction == null)
            {
                string error = string.Format(
                    CultureInfo.InvariantCulture,
                    InteractionManagerResource.InvalidOperationExceptionDtmUiCouldNotBeLoadedBasedOnSpecifiedInfo,
                    assemblyPath,
                    className);
                throw new InvalidOperationException(error);
            }

            IInvokeJobHandler invokeJobHandler = this.CreateJobHandler();
            InfrastructureService infrastructureService = new InfrastructureService(_loggingService, _interactionIdGenerator, invokeJobHandler, _uiThreadId);

            // No load entry is logged here, unlike the other Load methods; the interactor kind
            // depends on which UI interfaces the instance implements.
            IDtmUiFunction result = CreateDtmUiFunctionInteractor(dtmUiFunction, infrastructureService);
            return result;
        }


        /// <summary>
        /// Loads an <see cref="IStaticFunction">IStaticFunction</see>.
        /// </summary>
        /// <param name="dtmRootPath">Overrides the path to the DTM in the schema of the PC.</param>
        /// <param name="staticFunctionRef">Information about the <see cref="IStaticFunction">IStaticFunction</see> to be loaded.</param>
        /// <returns>Returns an instance of type <see cref="IStaticFunction">IStaticFunction</see>.</returns>
        IStaticFunction IInteractionManager.LoadStaticFunction(string dtmRootPath, DynamicClassReference staticFunctionRef)
        {
            if (staticFunctionRef == null)
            {
                throw new ArgumentNullException("staticFunctionRef");
            }

            string pathRoot = InteractionManager.GetPathRoot(dtmRootPath, staticFunctionRef.AssemblyInfo);
            string assemblyPath = InteractionManager.GetAssemblyPath(pathRoot, staticFunctionRef.AssemblyInfo);

            IStaticFunction staticFunction = InteractionManager.CreateFdtObject<IStaticFunction>(assemblyPath, staticFunctionRef.ClassName);

            if (staticFunction == null)
            {
                string error = string.Format(
                    CultureInfo.InvariantCulture,
                    InteractionManagerResource.InvalidOperationExceptionDtmCouldNotBeLoadedBasedOnSpecifiedInfo,
                    assemblyPath,
                    staticFunctionRef.ClassName);
                throw new InvalidOperationException(error);
            }

            // Same order as LoadDtm: validate the instance, then take a job handler reference,
            // then wrap and log.
            IInvokeJobHandler invokeJobHandler = this.CreateJobHandler();
            InfrastructureService infrastructureService = new InfrastructureService(_loggingService, _interactionIdGenerator, invokeJobHandler, _uiThreadId);
            InteractorBase result = InteractorFactory.CreateInteractor(staticFunction, typeof(IStaticFunction), infrastructureService, null);
            if (_loggingService.IsLoggingEnabled)
            {
                _loggingService.LogLoadStaticFunction(result.InteractorId, staticFunctionRef.AssemblyInfo.Name, staticFunctionRef.ClassName);
            }

            return (IStaticFunction)(object)result;
        }

        /// <summary>
        /// Loads a DTM as <see cref="IDtm">IDtm</see>; the loading info's root path is set to the folder of the DTM assembly.
        /// </summary>
        IDtm IInteractionManager.LoadDtm(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            IDtm dtm = ((IInteractionManager)this).LoadDtm(dtmLoadingInfo.DtmRootPath, dtmLoadingInfo.DtmObjectRef);
            dtmLoadingInfo.DtmRootPath = ResolveRootPath(dtmLoadingInfo.DtmRootPath, dtmLoadingInfo.DtmObjectRef.AssemblyInfo);
            return dtm;
        }

        /// <summary>
        /// Loads a DTM as <see cref="IDtmInfoBuilder">IDtmInfoBuilder</see>; the loading info's root path is set to the folder of the DTM assembly.
        /// </summary>
        IDtmInfoBuilder IInteractionManager.LoadDtmInfoBuilder(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            IDtmInfoBuilder dtmInfoBuilder = ((IInteractionManager)this).LoadDtmInfoBuilder(dtmLoadingInfo.DtmRootPath, dtmLoadingInfo.DtmObjectRef);
            dtmLoadingInfo.DtmRootPath = ResolveRootPath(dtmLoadingInfo.DtmRootPath, dtmLoadingInfo.DtmObjectRef.AssemblyInfo);
            return dtmInfoBuilder;
        }

        /// <summary>
        /// Loads the UI function class named by the loading info's object reference; the root path is set to the folder of the UI assembly.
        /// </summary>
        IDtmUiFunction IInteractionManager.LoadDtmUiFunction(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            AssemblyInfo assemblyInfo = dtmLoadingInfo.DtmObjectRef.AssemblyInfo;
            IDtmUiFunction dtmUiFunction = LoadDtmUiFunction(dtmLoadingInfo.DtmRootPath, assemblyInfo, dtmLoadingInfo.DtmObjectRef.ClassName);
            dtmLoadingInfo.DtmRootPath = ResolveDtmUiFunctionRootPath(dtmLoadingInfo.DtmRootPath, assemblyInfo);
            return dtmUiFunction;
        }

        /// <summary>
        /// Loads an <see cref="IStaticFunction">IStaticFunction</see>; the loading info's root path is set to the folder of the assembly.
        /// </summary>
        IStaticFunction IInteractionManager.LoadStaticFunction(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            IStaticFunction staticFunction = ((IInteractionManager)this).LoadStaticFunction(dtmLoadingInfo.DtmRootPath, dtmLoadingInfo.DtmObjectRef);
            dtmLoadingInfo.DtmRootPath = ResolveRootPath(dtmLoadingInfo.DtmRootPath, dtmLoadingInfo.DtmObjectRef.AssemblyInfo);
            return staticFunction;
        }

        /// <summary>
        /// Loads an <see cref="IStaticFunction2">IStaticFunction2</see>. The interactor factory has no
        /// interactor for this interface, so the object is returned as loaded.
        /// </summary>
        IStaticFunction2 IInteractionManager.LoadStaticFunction2(DtmObjectLoadingInfo dtmLoadingInfo)
        {
            DynamicClassReference staticFunctionRef = dtmLoadingInfo.DtmObjectRef;
            string pathRoot = InteractionManager.GetPathRoot(dtmLoadingInfo.DtmRootPath, staticFunctionRef.AssemblyInfo);
            string assemblyPath = InteractionManager.GetAssemblyPath(pathRoot, staticFunctionRef.AssemblyInfo);
            dtmLoadingInfo.DtmRootPath = Path.GetDirectoryName(assemblyPath);

            IStaticFunction2 staticFunction = InteractionManager.CreateFdtObject<IStaticFunction2>(assemblyPath, staticFunctionRef.ClassName);
            if (staticFunction == null)
            {
                string error = string.Format(
                    CultureInfo.InvariantCulture,
                    InteractionManagerResource.InvalidOperationExceptionDtmCouldNotBeLoadedBasedOnSpecifiedInfo,
                    assemblyPath,
                    staticFunctionRef.ClassName);
                throw new InvalidOperationException(error);
            }

            return staticFunction;
        }

        /// <summary>
        /// Helper method that retrieves the root path of a DTM defined by DTM root path and assembly information.
        /// </summary>
        /// <param name="dtmRootPath">Overrides the path to the DTM in the schema of the PC.</param>
        /// <param name="assemblyInfo">Assembly information.</param>
        /// <returns>The root path of the DTM.</returns>
        public string ResolveRootPath(string dtmRootPath, AssemblyInfo assemblyInfo)
        {
            string pathRoot = InteractionManager.GetPathRoot(dtmRootPath, assemblyInfo);
            string assemblyPath = InteractionManager.GetAssemblyPath(pathRoot, assemblyInfo);

            // Gives the folder that holds the DTM assembly, including any relative sub-path from
            // AssemblyInfo.Path. For example, a root of C:\X with a path of sub gives C:\X\sub.
            return Path.GetDirectoryName(assemblyPath);

        }


        /// <summary>
        /// Helper method that retrieves the root path of a DTMs ui function assembly defined by DTM root path and assembly information.
        /// </summary>
        /// <param name="dtmRootPath">Overrides the path to the DTM in the schema of the PC.</param>
        /// <param name="assemblyInfo">Assembly information.</param>
        /// <returns>The root path of the DTM.</returns>
        public string ResolveDtmUiFunctionRootPath(string dtmRootPath, AssemblyInfo assemblyInfo)
        {
            if (assemblyInfo == null)
            {
                throw new ArgumentNullException("assemblyInfo");
            }

            string pathRoot = InteractionManager.GetPathRoot(dtmRootPath, assemblyInfo);
            string assemblyPath = InteractionManager.GetDtmUiAssemblyPath(pathRoot, assemblyInfo);

            // GetDtmUiAssemblyPath signals "not found in the folder or in its UserInterfaces
            // subfolder" with an empty string, which is turned into an exception here.
            if (String.IsNullOrEmpty(assemblyPath))
            {
                throw new FileNotFoundException("DTM UI assembly file could not be found.");
            }

            return Path.GetDirectoryName(assemblyPath);

        }



        /// <summary>
        /// Helper method to create an instance of type <typeparamref name="TInterface">TInterface</typeparamref>.
        /// </summary>
        /// <typeparam name="TInterface">Interface to create as instance.</typeparam>
        /// <param name="filePath">Assembly which contains the specified class.</param>
        /// <param name="fullClassName">Class Name including the Namespace.</param>
        /// <returns>Returns an instance of type <typeparamref name="TInterface">TInterface</typeparamref>.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods")]
        private static TInterface CreateFdtObject<TInterface>(string filePath, string fullClassName) where TInterface : class
        {
            // LoadFrom loads the assembly into the load-from context, so its dependencies resolve
            // from its own folder. CreateInstance returns null if the type name is not found, and
            // needs a public parameterless constructor.
            Assembly dtmAssembly = Assembly.LoadFrom(filePath);
            object dtmDefinitionObj = dtmAssembly.CreateInstance(fullClassName);
            // The as-cast yields null for a wrong type instead of throwing, so callers must check
            // for null.
            return dtmDefinitionObj as TInterface;
        }


        /// <summary>
        /// Retrieves the path of the file referenced by an assemblyinfo.
        /// </summary>
        /// <param name="pathRoot">The root path.</param>
        /// <param name="assemblyInfo">The assembly information.</param>
        /// <returns>The file path of the assembly.</returns>
        internal static string GetAssemblyPath(string pathRoot, AssemblyInfo assemblyInfo)
        {
            string absoluteLocalPath = InteractionManager.GetLocalPathFromAssembly(pathRoot, assemblyInfo);
            // The name is combined with the folder and ".dll" is appended unless the name already
            // ends with it, compared case-insensitively.
            string filePath = InteractionManager.FixFileExtension(absoluteLocalPath, assemblyInfo.Name);
            if (!File.Exists(filePath))
            {
                StringBuilder builder = new StringBuilder();
                builder.AppendLine("DTM assembly file not found:");
                builder.AppendLine(filePath);
                throw new FileNotFoundException(builder.ToString(), filePath);
            }

            return filePath;
        }


        /// <summary>
        /// Retrieves the path of the file referenced by an AssemblyInfo.
        /// This method retrieves only DTM assemblies that are UserInterface assemblies:
        /// If the checked folder does not contain such an assembly it will check if the folder contains a 
        /// subfolder "UserInterfaces" which contains such an assembly.
        /// </summary>
        /// <param name="pathRoot">The root path.</param>
        /// <param name="assemblyInfo">The assembly information.</param>
        /// <returns>The file path of the assembly.</returns>
        internal static string GetDtmUiAssemblyPath(string pathRoot, AssemblyInfo assemblyInfo)
        {
            string absoluteLocalPath = InteractionManager.GetLocalPathFromAssembly(pathRoot, assemblyInfo);
            string filePath = InteractionManager.FixFileExtension(absoluteLocalPath, assemblyInfo.Name);

            if (File.Exists(filePath))
            {
                return filePath;
            }

            // This prevents a second descent when the path already ends in the UserInterfaces
            // folder. EndsWith is culture-sensitive and also matches a folder whose name merely
            // ends with this text.
            if (absoluteLocalPath.EndsWith(UserInterfacesFolderName))
            {
                return String.Empty;
            }

            // Fallback lookup: <folder>\UserInterfaces\<name>.dll.
            absoluteLocalPath = Path.Combine(absoluteLocalPath, UserInterfacesFolderName);
            filePath = InteractionManager.FixFileExtension(absoluteLocalPath, assemblyInfo.Name);
            if (!File.Exists(filePath))
            {
                return String.Empty;
            }
            return filePath;
        }

        /// <summary>
        /// Gets the path from assembly.
        /// </summary>
        /// <param name="pathRoot">The path root.</param>
        /// <param name="assemblyInfo">The assembly information.</param>
        /// <returns>The local path of the assembly folder.</returns>
        private static string GetLocalPathFromAssembly(string pathRoot, AssemblyInfo assemblyInfo)
        {
            // With no Path in AssemblyInfo, the assembly is expected directly in the root.
            if (assemblyInfo.Path == null)
            {
                return pathRoot;
            }
            Uri relativeOrAbsolutePath = assemblyInfo.Path;
            // Only file URIs can be absolute; http and other schemes are rejected.
            if (relativeOrAbsolutePath.IsAbsoluteUri && !relativeOrAbsolutePath.IsFile)
            {
                throw new InteractionManagerException(InteractionManagerResource.InteractionManagerExceptionAssemblyUriIsNotFileType);
            }

            if (!relativeOrAbsolutePath.IsAbsoluteUri && String.IsNullOrEmpty(pathRoot))
            {
                throw new ArgumentException(InteractionManagerResource.AssemblyInfoContainsRelativePathWithoutRoot, "pathRoot");
            }

            string localPath;
            if (!relativeOrAbsolutePath.IsAbsoluteUri)
            {
                // OriginalString keeps the relative text as written, because a relative Uri has no
                // LocalPath.
                localPath = Path.Combine(pathRoot, relativeOrAbsolutePath.OriginalString);
            }
            else
            { 
                localPath = relativeOrAbsolutePath.LocalPath;
            }
            return localPath;
        }

        /// <summary>
        /// Gets the root path for an assembly.
        /// </summary>
        /// <param name="dtmRootPath">The DTM root path.</param>
        /// <param name="assemblyInfo">The assembly information.</param>
        /// <returns>The root path.</returns>
        private static string GetPathRoot(string dtmRootPath, AssemblyInfo assemblyInfo)
        {
            // An absolute dtmRootPath overrides the shared install folder completely. A relative
            // dtmRootPath is appended under it instead.
            if (!string.IsNullOrEmpty(dtmRootPath) && Path.IsPathRooted(dtmRootPath))
            {
                return dtmRootPath;
            }

            string commonProgramFilesPath;
            bool is64BitApplication = assemblyInfo.SupportedTargetPlatform == TargetPlatform.x64;
            // A DTM that supports only x64 cannot load into a 32-bit process, so the error is
            // raised before any path lookup.
            if (is64BitApplication && !SystemHelper.Is64BitProcess)
            {
                throw new InteractionManagerException("Cannot evaluate the DTM Path because the dtm is 64bit only, but this is not a 64 bit process.");
            }
            if (is64BitApplication)
            {
                commonProgramFilesPath = SystemHelper.GetFolderPath(SystemHelper.SpecialFolder.CommonProgramFiles);
            }
            else
            {
                // Other DTMs use the x86 Common Files folder on 64-bit Windows, and the normal one
                // on 32-bit Windows.
                commonProgramFilesPath =
                    SystemHelper.GetFolderPath(SystemHelper.Is64BitOs ?
                        SystemHelper.SpecialFolder.CommonProgramFilesX86 :
                        SystemHelper.SpecialFolder.CommonProgramFiles);
            }
            // For example, a 32-bit DTM on 64-bit Windows with dtmRootPath "Vendor" gives
            // <CommonProgramFilesX86>\FDT\DTMs\Vendor.
            commonProgramFilesPath = Path.Combine(commonProgramFilesPath, @"FDT\DTMs");

            string pathRoot = commonProgramFilesPath;
            if (!String.IsNullOrEmpty(dtmRootPath))
            {
                pathRoot = Path.Combine(pathRoot, dtmRootPath);
            }

            return pathRoot;
        }

        /// <summary>
        /// Appends the .dll file extension if not defined.
        /// </summary>
        /// <param name="localPath">The local path.</param>
        /// <param name="assemblyName">Name of the assembly.</param>
        /// <returns>The file path including the .dll extension.</returns>
        private static string FixFileExtension(string localPath, string assemblyName)
        {
            string filePath = Path.Combine(localPath, assemblyName);
            String fileExtension = Path.GetExtension(filePath);

            // For example, "Driver" becomes "Driver.dll" and "Driver.DLL" is kept. "Driver.exe"
            // becomes "Driver.exe.dll".
            if (String.Compare(fileExtension, ".dll", StringComparison.OrdinalIgnoreCase) != 0)
            {
                filePath += ".dll";
            }

            return filePath;
        }

        /// <summary>
        /// Creates an DtmUiFunction interactor for an DtmUiFunction instance.
        /// </summary>
        /// <param name="dtmUiFunction">The DTM UI function.</param>
        /// <param name="infrastructureService">The infrastructure service.</param>
        /// <returns>
        /// An interactor instance of IDtmUiFunction.
        /// </returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope", Justification = "We will dispose the interactors out side this method.")]
        private static IDtmUiFunction CreateDtmUiFunctionInteractor(IDtmUiFunction dtmUiFunction, IInfrastructureService infrastructureService)
        {
            // The order matters: non-modal is tested first so that an instance implementing both
            // interfaces gets the dual-mode interactor, not the modal-only one.
            IDtmUiFunctionNonModal nonModal = dtmUiFunction as IDtmUiFunctionNonModal;
            if (nonModal != null)
            {
                // IDtmUiFunction is Non-Modal (is dual mode if it's also Modal)
                if (nonModal is IDtmUiFunctionModal)
                {
                    DtmUiFunctionDualModeInteractor dualModeInteractor = new DtmUiFunctionDualModeInteractor();
                    dualModeInteractor.Initialize(nonModal, infrastructureService, null);
                    return dualModeInteractor;
                }

                DtmUiFunctionNonModalInteractor nonModaleInteractor = new DtmUiFunctionNonModalInteractor();
                nonModaleInteractor.Initialize(nonModal, infrastructureService, null);
                return nonModaleInteractor;
            }

            // IDtmUiFunction is either modal or just IDtmUiFunction (without modal or non-modal interface)
            IDtmUiFunctionModal modal = dtmUiFunction as IDtmUiFunctionModal;
            if (modal != null)
            {
                DtmUiFunctionModalInteractor interactor = new DtmUiFunctionModalInteractor();
                interactor.Initialize(modal, infrastructureService, null);
                return interactor;
            }

            // IDtmUiFunction is neither modal or non-modal
            IDtmUiControlFunction uiControlFunction = dtmUiFunction as IDtmUiControlFunction;
            if (uiControlFunction != null)
            {
                DtmUiControlFunctionInteractor interactor = new DtmUiControlFunctionInteractor();
                interactor.Initialize(uiControlFunction, infrastructureService, null);
                return interactor;
            }

            // check for strict UiCommand
            if (dtmUiFunction is ICommandFunction) {
                DtmUiCommandFunctionInteractor interactor = new DtmUiCommandFunctionInteractor();
                interactor.Initialize(dtmUiFunction, infrastructureService, null);
                return interactor;
            }

            // Any other IDtmUiFunction falls back to the generic interactor.
            DtmUiFunctionInteractor dtmUiFunctionInteractor = new DtmUiFunctionInteractor();
            dtmUiFunctionInteractor.Initialize(dtmUiFunction, infrastructureService, null);
            return dtmUiFunctionInteractor;
        }


        /// <summary>
        /// Creates and returns the invoke job handler that matches the used threading model
        /// (configured in the configuration file).
        /// </summary>
        /// <returns>Invoke job handler configured by configuration file.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2000:DisposeObjectsBeforeLosingScope")]
        private IInvokeJobHandler CreateJobHandler() {
            switch (_configuration.InvocationThreadConfiguration) {
                case InvocationThreadConfiguration.SharedThread:
                    // Shared mode relies on the constructor's handler; it is null after Dispose,
                    // so loads after disposal fail here.
                    if (_globalJobHandler == null) {
                        throw new InvalidOperationException(InteractionManagerResource.InvalidOperationExceptionGlobalJobHandlerIsNull);
                    }
                    // Each load takes one reference to the shared handler, and the same handler
                    // instance is handed out every time.
                    _globalJobHandler.IncrementReferenceCounter();
                    return _globalJobHandler;

                case InvocationThreadConfiguration.OneThreadPerDtmObject:
                    // Each loaded object gets its own handler, registered with the shared watchdog
                    // and starting with one reference.
                    InvokeJobHandler dtmSpecificHandler = new InvokeJobHandler(_jobHandlerWatchdog, true);
                    dtmSpecificHandler.IncrementReferenceCounter();
                    return dtmSpecificHandler;
                default:
                    throw new ArgumentException(InteractionManagerResource.ArgumentExceptionUnknownJobHandlerConfiguration);
            }
        }

        /// <summary>
        /// Loads an <see cref="InteractionManagerConfiguration">InteractionManagerConfiguration</see> from the application configuration file.
        /// </summary>
        /// <returns>Configuration loaded from configuration file or default configuration.</returns>
        [SuppressMessage("Microsoft.Reliability", "CA2001:AvoidCallingProblematicMethods")]
        public static InteractionManagerConfiguration LoadConfiguration() {
            // A missing file, an IO error or a malformed file all fall back to the default
            // configuration; other exception types propagate.
            InteractionManagerConfiguration configuration = null;

            try {
                // load .config file
                string configFilePath = GetConfigPath();
                if (File.Exists(configFilePath)) {
                    DataContractSerializer serializer = new DataContractSerializer(typeof(InteractionManagerConfiguration));
                    using (FileStream fs = new FileStream(configFilePath, FileMode.Open, FileAccess.Read, FileShare.Read)) {
                        configuration = (InteractionManagerConfiguration) serializer.ReadObject(fs);
                    }
                }
            } catch (IOException e) {
                System.Diagnostics.Debug.WriteLine("Could not read IM configuration: " + e.Message);
            } catch (SerializationException e) {
                System.Diagnostics.Debug.WriteLine("Found IM configuration but could not read it: " + e.Message);
            }

            return configuration ?? new InteractionManagerConfiguration();
        }

        /// <summary>
        /// Gets the path of the application configuration file.
        /// </summary>
        /// <returns>The path of the configuration file.</returns>
        private static string GetConfigPath()
        {
            Assembly currentAssembly = Assembly.GetExecutingAssembly();
            // The file is named after this assembly, e.g. Fdt.InteractionManagement.config, and
            // sits next to the DLL rather than the host executable's config.
            string configFileName = currentAssembly.GetName().Name + ".config";

            string parentFolder = Path.GetDirectoryName(currentAssembly.Location);
            // A null directory means Location gave no folder; the bare file name is then resolved
            // against the current directory.
            if (parentFolder != null)
            {
                configFileName = Path.Combine(parentFolder, configFileName);
            }
            return configFileName;
        }


        /// <summary>
        /// Gets the name of the class.
        /// </summary>
        /// <param name="uiFunctionInfo">The UI function information.</param>
        /// <returns>The class name of the UI function.</returns>
        /// <exception cref="System.NotSupportedException">The UI function information type is not supported.</exception>
        private static string GetClassName(UiFunctionInfo uiFunctionInfo)
        {
            // Only these three info types are accepted; all three take the class name from the
            // base property.
            if (uiFunctionInfo is UiControlFunctionInfo)
            {
                return uiFunctionInfo.ClassName;
            }

            if (uiFunctionInfo is UiAppFunctionInfo)
            {
                return uiFunctionInfo.ClassName;
            }

            if (uiFunctionInfo is UiCommandFunctionInfo) {
                return uiFunctionInfo.ClassName;
            }
            throw new NotSupportedException();
        }



        #endregion
    }
}
