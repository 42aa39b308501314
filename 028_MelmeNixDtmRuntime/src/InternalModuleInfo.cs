using System.Reflection;

namespace MelmeNix.DtmRuntime
{
    internal class InternalModuleInfo
    {
        public InternalModuleInfo()
        {

        }

        #region Public static API

        /// <summary>
        /// shared readonly module specifier
        /// </summary>
        public readonly static string ModuleName = Assembly.GetExecutingAssembly().GetName().Name;

        /// <summary>Setting that switches the collection of unused DTMs (memory optimization) on or off.</summary>
        public const string SettingName_EnableMemoryOptimization = "configuration/appSettings/settings/add[@key = \"EnableMemoryOptimization\"]";

        #endregion
    }
}
