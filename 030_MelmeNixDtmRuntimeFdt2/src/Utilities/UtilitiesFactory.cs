namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Creates the runtime's utilities for the FDT 2 runtime.
    /// </summary>
    internal static class UtilitiesFactory
    {
        public static IKnownTypesAnalyzer CreateKnownTypesAnalyzer(bool includeFields)
        {
            return new KnownTypesAnalyzer(includeFields);
        }
    }
}
