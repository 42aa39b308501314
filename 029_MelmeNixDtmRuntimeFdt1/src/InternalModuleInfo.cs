using System.Reflection;

namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Holds module-wide constants only.
    /// </summary>
    internal class InternalModuleInfo
    {
        #region internal properties
        /// <summary>
        /// Assembly of the module.
        /// </summary>
        public static readonly string ModuleName = Assembly.GetExecutingAssembly().GetName().Name;

        /// <summary>
        /// FDT Major version of the Fdt1 Proxy assembly
        /// </summary>
        internal const int MajorFdtVersion = 1;
        #endregion

    }
}
