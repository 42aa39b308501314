using MelmeNix.DtmRuntime;
using System;

/// <summary>
/// Converts <see cref="Type"/> to string or string to <see cref="Type"/> without depending 
/// on KnownType stored in XmlObjectSerializer
/// </summary>
internal sealed class DefaultTypeResolver : ITypeResolver
{
    /// <summary>
    /// Type.GetType resolves the name against the calling assembly and mscorlib, so other types
    /// need an assembly-qualified name.
    /// </summary>
    public Type GetType(string typeFullName)
    {
        if (string.IsNullOrEmpty(typeFullName))
        {
            throw new ArgumentException("typeFullName can't be null or empty");
        }

        return Type.GetType(typeFullName, throwOnError: true);
    }
}
