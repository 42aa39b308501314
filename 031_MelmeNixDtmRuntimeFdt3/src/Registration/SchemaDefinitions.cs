namespace MelmeNix.Runtime.Utilities
{
    internal static class SchemaDefinitions
    {
    }
}
