/// <summary>
/// The texts of the interop that are kept behind numeric keys. The resource table is not in the repository: each key
/// gives a placeholder made from the key.
/// </summary>
internal static class ResourceStrings
{
    internal static string GetResourceString(int id)
    {
        return "#" + id;
    }
}
