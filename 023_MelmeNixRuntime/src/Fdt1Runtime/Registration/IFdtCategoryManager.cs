namespace MelmeNix.Runtime.Fdt1Runtime.Registration
{
    internal interface IFdtCategoryManager
    {
        /// <summary>
        /// Must be called before GetFirstProgId and GetNextProgId, which iterate the result.
        /// </summary>
        void EnumClassesOfCategory(string catIdSymbolicName);
        string GetFirstProgId();
        string GetNextProgId();
        bool IsClassOfCategory(string progId, string catIdSymbolicName);

        /// <summary>
        /// Disforces fetching the DTM registry next call
        /// </summary>
        void ClearCache();
    }
}
