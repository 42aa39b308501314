namespace Fdt.InteractionManagement.Logging.ParameterInfos.Enums
{
    /// <summary>
    /// The kind of a parameter info, the first value of its prolog in a stream.
    /// </summary>
    internal enum ParameterInfoType
    {
        NullParameterInfo,
        BaseTypeParameterInfo,
        FdtDatatypeParameterInfo,
        InteractorParameterInfo
    }
}
