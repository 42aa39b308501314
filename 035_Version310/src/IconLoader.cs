/// <summary>
/// Loads an icon from a file, returning null when the file is missing or the Icon constructor
/// throws.
/// </summary>
internal static class IconLoader
{
    public static System.Drawing.Icon LoadIcon(string path)
    {
        try
        {
            if (!System.IO.File.Exists(path))
                return null;
            return new System.Drawing.Icon(path);
        }
        catch (System.Exception)
        {
            return null;
        }
    }
}
