/// <summary>
/// Look-up of the FDT 1.2 runtime's hidden strings by number. The texts are not part of the sources; each look-up
/// answers with a placeholder made from its number.
/// </summary>
internal static class r
{
    public static string en(int id)
    {
        return "#" + id;
    }

    /// <summary>
    /// The placeholder is an XML name ("_" and the number): where the hidden text is an XPath, a namespace prefix or a
    /// setting's path, it selects nothing (the setting's default) instead of failing to parse.
    /// </summary>
    public static string eq(int id)
    {
        return "_" + id;
    }
}
