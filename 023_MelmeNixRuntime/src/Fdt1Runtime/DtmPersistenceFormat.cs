/*
 * Two DTM persistence formats, numbered from 1; zero matches neither member.
 */
namespace MelmeNix.Runtime.Fdt1Runtime
{
    internal enum DtmPersistenceFormat
    {
        PersistStream = 1,
        PersistPropertyBag = 2
    }
}
