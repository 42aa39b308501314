/// <summary>
/// The assembly of the interop, named as the source of its log events.
/// </summary>
internal static class ExecutingAssemblyInfo
{
    public static string AssemblyName
    {
        get { return typeof(ExecutingAssemblyInfo).Assembly.GetName().Name; }
    }
}
