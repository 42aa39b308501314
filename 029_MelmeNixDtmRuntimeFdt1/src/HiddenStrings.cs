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

    public static string eq(int id)
    {
        return "#" + id;
    }
}
