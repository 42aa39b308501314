/*
 * Exposes the custom attributes of a data object as a read-only property.
 */
namespace MelmeNix.Runtime.Data
{
    internal interface ICustomizable
    {
        ICustomAttributes CustomAttributes { get; }
    }
}
