namespace MelmeNix.Runtime
{
    /// <summary>
    /// List of DTM types considered unstable.
    /// </summary>
    public interface IUnstableDTMList
    {
        /// <summary>
        /// DTM types marked unstable; the list is changed through Add, Remove and Clear.
        /// </summary>
        ITypeInfoProvider[] DTMs { get; }
        void Add(ITypeInfoProvider info);
        void Remove(ITypeInfoProvider info);
        void Clear();
    }
}
