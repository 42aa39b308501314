namespace MelmeNix.Runtime.Const
{
    /// <summary>
    /// What of a DTM's data changed, as the DTM data's data changed events name it.
    /// </summary>
    internal static class ParameterTypes
    {
        /// <summary>The DTM's process data (I/O channels) changed.</summary>
        public const string IOData = "IOData";

        /// <summary>The DTM's tag changed.</summary>
        public const string Tag = "Tag";
    }
}
