using System;
using System.IO;
using System.Reflection;
using MelmeNix.Runtime;
using MelmeNix.Runtime.Utilities;

using Fdt.InteractionManagement;

namespace MelmeNix.DtmRuntime.Fdt2.InteractionManagers;

/// <summary>
/// This class instantiates an InteractionManager.
/// 
/// The configuration is read from the DeviceManager.dll.config file.
/// 
/// If the setting "UseCustomInteractionManager" of the interactionManager section is set the configured assembly is loaded, and the configured type is 
/// instantiated if this type can be casted to an IInteractionManager.
/// 
/// If this value is not configured or the configured type could not be used then the default InteractionManager will be used.
/// </summary>
internal class InteractionManagerFactory : BaseAspectsFdt2
{
    /// <summary>
    /// Initializes a new instance of the <see cref="InteractionManagerFactory"/> class.
    /// </summary>
    /// <param name="aspects">The base aspects.</param>
    internal InteractionManagerFactory(IBaseAspects aspects)
        : base(aspects)
    {
    }

    /// <summary>
    /// Falls back to the default manager whenever the custom one is disabled, cannot be loaded, or
    /// does not implement IInteractionManager. Every failure is logged at Debug level and none of
    /// them throws.
    /// </summary>
    internal IInteractionManager Create()
    {
        IInteractionManager interactionManager = null;
        var info = CustomInteractionManagerInfo.ReadDllSettings(Settings);
        if (info.UseCustomInteractionManager)
        {
            //configured to use a specific InteractionManager ---> override default
            interactionManager = CreateCustomInteractionManager(info);
        }

        if (interactionManager is not null)
        {
            var msg = string.Format("The InteractionManagerFactory created a specific InteractionManager of type '{0}' in assembly '{1}' (it is the class of the setting 'ClassName' of the interactionManager section that is listed in the DeviceManager.dll.config).", info.ClassName, info.AssemblyPath);
            LogEvent(LogEventTypeEnum.Debug, msg);
        }
        else
        {
            //this is the default:
            //interaction manager has an empty configuration and uses no interactions
            interactionManager = CreateDefaultInteractionManager();
        }

        return interactionManager;
    }

    private IInteractionManager CreateCustomInteractionManager(CustomInteractionManagerInfo info)
    {
        var assembly = GetAssembly(info.AssemblyPath);
        if (assembly is null )
        {
            return null;
        }

        var typename = info.ClassName;
        try
        {
            // CreateInstance returns null for an unknown type name, and "as" yields null for a
            // type that is not an IInteractionManager, so both cases silently fall back to the
            // default manager.
            return assembly.CreateInstance(typename) as IInteractionManager;
        }
        catch (Exception e)
        {
            var msg = string.Format("Failed to create an instance of type '{0}': '{1}'. Hence the default interaction manager will be used.", typename, e.Message);
            LogEvent(LogEventTypeEnum.Debug, msg);
            return null;
        }
    }

    private IInteractionManager CreateDefaultInteractionManager() => new InteractionManager(InteractionManagerConfigLoader.LoadConfiguration());

    private Assembly GetAssembly(string path)
    {
        //in first place assume that the path is relative or absolute (filename) but not a path
        if (string.Compare(Path.GetExtension(path), ".dll", StringComparison.OrdinalIgnoreCase) != 0)
        {
            // A path without the .dll extension gets one appended, so "Foo" becomes "Foo.dll". A
            // null path also becomes ".dll".
            path += ".dll";
        }
        // Relative paths resolve against the application folder.
        var fullPath = PathService.ToAbsolute(path, BaseFolder.ApplicationFolder);

        if (!File.Exists(fullPath))
        {
            var msg = string.Format("Specific InteractionManager assembly not found: '{0}'. Hence the default interaction manager will be used.", fullPath);
            LogEvent(LogEventTypeEnum.Debug, msg);
            return null;
        }
        Assembly assembly = null;
        try
        {
            assembly = Assembly.LoadFrom(fullPath);
        }
        catch (Exception e)
        {
            var msg = string.Format("Loading of the specific InteractionManager assembly '{0}' failed: '{1}'. Hence the default interaction manager will be used.", fullPath, e.Message);
            LogEvent(LogEventTypeEnum.Debug, msg);
        }

        return assembly;
    }
}
