/*
 * Produces the interaction manager for the container. Create reads the custom-manager settings
 * and, if enabled, tries to load the configured assembly and instantiate the named class. Every
 * failure along that path is logged at Information level or silently yields null. Create then
 * falls back to the default InteractionManager, built from the configuration file loaded by
 * InteractionManagerConfigLoader.
 */
using System;
using System.IO;
using System.Reflection;
using Fdt.InteractionManagement;
using Fdt.InteractionManagement.Configuration;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

namespace MelmeNix.DtmRuntime.Fdt3.InteractionManagers
{
    /// <summary>
    /// Provides access to different <see cref="IInteractionManager"/> implementations to
    /// the FDT 3.0 Container. 
    /// </summary>
    internal class InteractionManagerFactory : BaseAspectsFdt3
    {

        #region Constructor

        internal InteractionManagerFactory(IBaseAspects aspects) : base(aspects) { }
        #endregion

        #region Methods

        internal IInteractionManager Create()
        {
            IInteractionManager result = null;
            // Settings are re-read on each call, so a changed setting takes effect on the next
            // Create.
            CustomInteractionManagerInfo customInteractionManagerInfo = CustomInteractionManagerInfo.ReadDllSettings(base.Settings);

            if (customInteractionManagerInfo.UseCustomInteractionManager)
            {
                result = CreateCustomInteractionManager(customInteractionManagerInfo);
            }

            // A non-null result here can only come from the custom path, so the log entry is
            // written only when the custom manager was actually instantiated.
            if (result != null)
            {
                // notify the user that he uses a custom interaction manager implementation.
                string logEntry = string.Format("Using custom interaction manager implementation '{0}' of assembly '{1}'", customInteractionManagerInfo.ClassName, customInteractionManagerInfo.AssemblyPath);
                LogEvent(LogEventTypeEnum.Information, logEntry);
            }
            else
            {
                // no custom interaction manager is selected, so we use the default one.
                result = CreateDefaultInteractionManager();
            }

            return result;
        }

        private IInteractionManager CreateCustomInteractionManager(CustomInteractionManagerInfo info)
        {
            Assembly assembly = LoadCustomInteractionManagerAssembly(info.AssemblyPath);
            if (assembly == null)
                return null;

            string className = info.ClassName;

            try
            {
                // CreateInstance returns null when the class name is not found, and the 'as' cast
                // yields null when the type does not implement IInteractionManager; neither case
                // is logged, and Create falls back to the default.
                return (assembly.CreateInstance(className) as IInteractionManager);
            }
            catch (Exception e)
            {
                string logMessage = string.Format("Could not create instance of custom interaction manager implementation '{0}'. Exception message: {1}", className, e.Message);
                LogEvent(LogEventTypeEnum.Information, logMessage);
                return null;
            }
        }

        private IInteractionManager CreateDefaultInteractionManager()
        {
            // The default manager always gets a configuration; the loader returns an empty one
            // when the file is missing or unreadable.
            return new InteractionManager(InteractionManagerConfigLoader.LoadConfiguration());
        }

        private Assembly LoadCustomInteractionManagerAssembly(string path)
        {
            // first ensure that the path has the correct extension
            const string dllExtension = ".dll";

            // Examples: "Custom" becomes "Custom.dll", "Custom.DLL" is kept, and "Custom.exe"
            // becomes "Custom.exe.dll"; an unset (null) path becomes ".dll".
            bool hasDllExtension = (String.Compare(Path.GetExtension(path), dllExtension, StringComparison.OrdinalIgnoreCase) == 0);
            if (!hasDllExtension)
                path += dllExtension;
            
            // now ensure that an absolute path is used

            string absolutePath = PathService.ToAbsolute(path);

            // now check if the file exists
            if (!File.Exists(absolutePath))
            {
                // A missing file is logged with the resolved absolute path, which shows where the
                // lookup actually went.
                string logMessage = string.Format("Specified file '{0}' for custom interaction manager implementation could not be resolved", absolutePath);
                LogEvent(LogEventTypeEnum.Information, logMessage);
                return null;
            }

            // now load the assembly

            Assembly result = null;

            try
            {
                // Load failures are logged and leave result null, so the caller falls back to the
                // default manager.
                result = Assembly.LoadFrom(absolutePath);
            }
            catch (Exception e)
            {
                string logMessage = string.Format("Could not load '{0}' as custom interaction manager. Exception message: {1}", absolutePath, e.Message);
                LogEvent(LogEventTypeEnum.Information, logMessage);
            }

            return result;
        }


        #endregion
    }
}
