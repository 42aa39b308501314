/*
 * Chooses the interaction manager the runtime uses. Create reads a flag, an assembly path and a
 * class name from the frame settings. With the flag set, LoadAssembly and
 * CreateCustomInteractionManager try to instantiate that class; a missing file, a load failure or
 * an instantiation failure is logged at fdtInfo level and yields null. A null custom result, or a
 * cleared flag, falls back to an InteractionManager built from the configuration that
 * InteractionManagerConfigLoader loads.
 */
using System;
using System.IO;
using System.Reflection;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;
using MelmeNix.Runtime.Fdt2Runtime.InteractionManagers;
using MelmeNix.Runtime.ComponentImplementation.Utilities;
using MelmeNix.Runtime.Callbacks;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.Resources;
using MelmeNix.Runtime.Trace;

namespace MelmeNix.Runtime.Fdt2Runtime.InteractionManagers
{
    internal class InteractionManagerFactory : BaseAspects
    {
        internal InteractionManagerFactory(BaseAspects baseAspects) : base(baseAspects)
        {
        }

        /// <summary>
        /// Only a custom instance that was actually obtained is logged as loaded, and every null
        /// from the custom path leads to the default manager instead.
        /// </summary>
        internal IInteractionManager Create()
        {
            IInteractionManager create = null;
            CustomInteractionManagerInfo customInfo = CustomInteractionManagerInfo.ReadDllSettings(Settings);

            // create custom Interaction Manager if required
            if (customInfo.UseCustomInteractionManager) {
                create = CreateCustomInteractionManager(customInfo);
            }
            if (create != null) {
                string text = string.Format("Loaded custom Interaction Manager class {0} from assembly {1}.", customInfo.ClassName, customInfo.AssemblyPath);
                LogEvent(LogEventTypeEnum.fdtInfo, text);
            }
            else {
                create = CreateDefaultInteractionManager();
            }

            return create;
        }

        private IInteractionManager CreateCustomInteractionManager(CustomInteractionManagerInfo customInfo)
        {
            Assembly assembly = LoadAssembly(customInfo.AssemblyPath);
            if (assembly == null) {
                return null;
            }

            string className = customInfo.ClassName;

            try {
                // Assembly.CreateInstance returns null when no type of that name exists, and the
                // as cast gives null when the type does not implement IInteractionManager. Neither
                // case is logged here, and both make Create fall back. A null class name throws
                // instead, and the catch turns that into a logged null.
                return assembly.CreateInstance(className) as IInteractionManager;
            }
            catch (Exception ex) {
                string text = string.Format("Create instance of the custom Interaction Manager class {0} failed: {1}.", className, ex.Message);
                LogEvent(LogEventTypeEnum.fdtInfo, text);
                return null;
            }
        }

        private IInteractionManager CreateDefaultInteractionManager()
        {
            InteractionManagerConfiguration interactionManagerConfiguration = InteractionManagerConfigLoader.LoadConfiguration();
            return new InteractionManager(interactionManagerConfiguration);
        }

        private Assembly LoadAssembly(string assemblyPath)
        {
            string extension = Path.GetExtension(assemblyPath);
            // The extension is compared without regard to case and appended only when missing:
            // "Custom.Im" becomes "Custom.Im.dll", "Custom.DLL" is kept, and a null path becomes
            // ".dll".
            if (string.Compare(extension, ".dll", System.StringComparison.OrdinalIgnoreCase) != 0) {
                assemblyPath += ".dll";
            }
            string filePath = PathService.ToAbsolute(assemblyPath, BaseFolder.RuntimeFrameAssemblyFolder);

            // test if file exists first
            if (File.Exists(filePath) == false) {
                string text = string.Format("The custom Interaction Manager assemly does not exist at: {0}.", filePath);
                LogEvent(LogEventTypeEnum.fdtInfo, text);
                return null;
            }

            Assembly assembly = null;
            try {
                // Assembly.LoadFrom throws for a file it cannot load as an assembly; the exception
                // is logged and swallowed, so assembly stays null and Create falls back.
                assembly = Assembly.LoadFrom(filePath);
            }
            catch (Exception ex) {
                string text = string.Format("Load the custom Interaction Manager assembly {0} failed: {1}.", filePath, ex.Message);
                LogEvent(LogEventTypeEnum.fdtInfo, text);
            }
            return assembly;
        }
    }

    internal class CustomInteractionManagerInfo
    {
        public bool UseCustomInteractionManager { get; set; }
        public string AssemblyPath { get; set; }
        public string ClassName { get; set; }

        public static CustomInteractionManagerInfo ReadDllSettings(RuntimeFrameSettings frameSettings)
        {
            // Missing keys yield the given defaults, false and null. The (string)null casts give
            // the default argument the string type, so these calls resolve to the string-returning
            // GetSetting.
            bool useCustomInteractionManager = frameSettings.GetSetting("configuration/appSettings/settings/interactionManager/add[@key = \"UseCustomInteractionManager\"]", false);
            string assemblyPath = frameSettings.GetSetting("configuration/appSettings/settings/interactionManager/add[@key = \"AssemblyPath\"]", (string)null);
            string className = frameSettings.GetSetting("configuration/appSettings/settings/interactionManager/add[@key = \"ClassName\"]", (string)null);

            var customInfo = new CustomInteractionManagerInfo 
            { 
                UseCustomInteractionManager = useCustomInteractionManager,
                AssemblyPath = assemblyPath,
                ClassName = className
            };
            return customInfo;
        }
    }
}
