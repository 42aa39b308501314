namespace MelmeNix.Runtime
{
    /// <summary>
    /// Rating of a matching result.
    /// </summary>
    public enum ResultRatingEnum
    {
        /// <summary>
        /// exact is 0, and the values follow the order of the members.
        /// </summary>
        exact = 0,
        generic = 1,
        nothing = 2,
        uncertain = 3,
        specific = 4,

        // The ratings under the names the matching code uses.
        Recommended = exact,
        BestMatching = specific,
        NotRecommended = uncertain,
        Unsuitable = nothing,
        Error = generic,
    }
}
