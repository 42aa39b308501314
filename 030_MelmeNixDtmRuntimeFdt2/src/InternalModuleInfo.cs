using System.Reflection;

namespace MelmeNix.DtmRuntime.Fdt2;

/// <summary>
/// INTERNAL USE ONLY - Not part of DTM Runtime API
/// </summary>
internal class InternalModuleInfo
{
    /// <summary>
    /// Gets the name of the current module
    /// </summary>
    public static readonly string ModuleName = Assembly.GetExecutingAssembly().GetName().Name;

    /// <summary>
    /// The version of the FDT spec that is implemented by DtmRuntimeFdt2.dll
    /// </summary>
    internal const int MajorFdtVersion = 2;
}
