namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Names of the worker threads of the FDT 2 runtime's project.
    /// </summary>
    internal static class GlobalObjectNameProvider
    {
        /// <summary>The thread that runs the callback jobs of the DTMs.</summary>
        public const string JobService = "Fdt2JobService";

        /// <summary>The thread that hands child DTM events to the parent DTMs.</summary>
        public const string ChildDtmService = "Fdt2ChildDtmService";
    }
}
