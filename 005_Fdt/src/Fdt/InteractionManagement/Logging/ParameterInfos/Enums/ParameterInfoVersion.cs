namespace Fdt.InteractionManagement.Logging.ParameterInfos.Enums
{
    /// <summary>
    /// The version of the stream format of a parameter info.
    /// </summary>
    internal enum ParameterInfoVersion
    {
        Version1 = 1
    }
}
