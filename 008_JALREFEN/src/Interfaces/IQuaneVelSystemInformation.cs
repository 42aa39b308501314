using Microsoft.Win32;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Read-only view of the application's file-system and registry locations. KeyMain, KeyAddins
    /// and KeySettings are live RegistryKey handles from Microsoft.Win32, which is
    /// Windows-specific. Whether callers may dispose these handles is not stated by this contract,
    /// so treat them as owned by the implementer.
    /// </summary>
    public interface IQuaneVelSystemInformation : IQuaneVelDescriptor
    {
        /// <summary>
        ///  Path to global application settings
        /// </summary>
        string Path { get; }
        /// <summary>
        /// Path of the XSLTemplate directory
        /// </summary>
        string XSLTemplatePath { get; }
        /// <summary>
        /// Path of the XMLTemplate directory
        /// </summary>
        string XMLTemplatePath { get; }
        /// <summary>
        /// Path of the XMLSchema directory
        /// </summary>
        string XMLSchemaPath { get; }
        /// <summary>
        /// Path of the Template directory
        /// </summary>
        string TemplatePath { get; }
        /// <summary>
        /// Path of the global application settings
        /// </summary>
        string CommonAppSettingsPath { get; }
        /// <summary>
        ///  Path to the local machine registry
        /// </summary>
        string LocalMachineRegistryPath { get; }
        /// <summary>
        ///  Path to the local machine registry 
        /// </summary>
        string LocalMachineRegistryCorePath { get; }
        /// <summary>
        ///  Path to the user registry
        /// </summary>
        string CurrentUserRegistryPath { get; }
        /// <summary>
        /// Microsoft specific: Hierarchically organized data in the local machine registry
        /// </summary>
        RegistryKey KeyMain { get; }
        /// <summary>
        /// Microsoft specific: add-in data from the local machine registry
        /// </summary>
        RegistryKey KeyAddins { get; }
        /// <summary>
        /// Microsoft specific: General settings from the local machine registry
        /// </summary>
        RegistryKey KeySettings { get; }
    }
}
