namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>
    /// Assembly name constants of RuntimeFrame assemblies.
    /// </summary>
    internal static class AssemblyNameConstants
    {
        /// <summary>
        /// Assembly full name of the RuntimeFrame assembly.
        /// Can be used as argument in "System.AppDomain.CurrentDomain.Load(string assemblyName)".
        /// </summary>
        public const string RuntimeFrameAssemblyFullName =
                                "RuntimeFrame, Version=1.0.0.0, " +
                                "Culture=neutral, " +
                                "PublicKeyToken=ffa0f8a804da1931";

        /// <summary>
        /// Assembly full name of the RuntimeFrame interface assembly.
        /// Can be used as argument in "System.AppDomain.CurrentDomain.Load(string assemblyName)".
        /// </summary>
        public const string RuntimeFrameInterfaceAssemblyFullName =
                                "RuntimeFrame.Interfaces, Version=4.1.1.0, " +
                                "Culture=neutral, " +
                                "PublicKeyToken=ffa0f8a804da1931";
    }
}
