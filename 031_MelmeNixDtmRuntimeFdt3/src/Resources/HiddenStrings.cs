/// <summary>
/// Look-up of the FDT 3 runtime's hidden strings by number. The texts are not part of the sources; each look-up
/// answers with a placeholder made from its number.
/// </summary>
internal static class t
{
    internal static string ek(int id)
    {
        return "#" + id;
    }
}
