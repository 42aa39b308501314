namespace MelmeNix.DtmInterop.Fdt1From2
{
    /// <summary>
    /// The interop's hidden strings (resource names and texts looked up by number): not decoded, each is "#" and its
    /// number.
    /// </summary>
    internal static class StringLookup
    {
        internal static string aw(int id)
        {
            return "#" + id;
        }
    }
}
