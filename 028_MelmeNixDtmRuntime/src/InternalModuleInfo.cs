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

        #endregion
    }
}
