using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt2.InteractionManagers;

/// <summary>
/// Describes a custom InteractionManager from the DeviceManager.dll.config file.
/// </summary>
internal class CustomInteractionManagerInfo
{
    /// <summary>
    /// Gets or sets if a custom interaction manager should be used instead of the default one.
    /// </summary>
    public bool UseCustomInteractionManager { get; set; }

    /// <summary>
    /// Gets or sets the assembly path of the assembly that implements the custom interaction manager.
    /// </summary>
    public string AssemblyPath { get; set; }

    /// <summary>
    /// Gets or sets the full class name of the class that implements the custom interaction manager.
    /// </summary>
    public string ClassName { get; set; }

    /// <summary>
    /// Reads the dll.config settings for the custom interaction manager.
    /// </summary>
    /// <param name="settings">The dll.config settings.</param>
    /// <returns>An object that describes the custom interaction manager.</returns>
    public static CustomInteractionManagerInfo ReadDllSettings(IRuntimeFrameSettings settings)
    {
        // A missing Use setting defaults to false, so the default manager is used. Missing path
        // and class name settings stay null.
        var use = settings.GetSetting(DllSettingConstants.UseCustomInteractionManager, false);
        var path = settings.GetSetting(DllSettingConstants.CustomInteractionManagerAssemblyPath, (string)null);
        var name = settings.GetSetting(DllSettingConstants.CustomInteractionManagerClassName, (string)null);
        return new CustomInteractionManagerInfo { UseCustomInteractionManager = use, AssemblyPath = path, ClassName = name };
    }
}
