using System.Collections;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Base list interface for proxy based lists.
    /// </summary>
    public interface IDTMProxyList : IEnumerable
    {
        /// <summary>
        /// Gets the DTM with the specified DTM ID.
        /// <para id="NoEx"/>
        /// </summary>
        /// <param name="dtmId">The DTM ID of the DTM.</param>
        /// <returns>
        /// The requested DTM from the DTM list.
        /// </returns>
        IDTMProxy this[string dtmId] { get; }

        /// <summary>
        /// Gets the DTM with the specified index.
        /// <para id="NoEx"/>
        /// </summary>
        /// <param name="index">The index of a DTM in the DTM list.</param>
        /// <returns>
        /// The requested DTM from the DTM list.
        /// </returns>
        /// <exception cref="System.IndexOutOfRangeException">If <paramref name="index"/> is less than 0 or greater than <see cref="Count()"/>.</exception>
        IDTMProxy this[int index] { get; }

        /// <summary>
        /// Returns the number of DTMs within the list of DTMs.
        /// </summary>
        /// <returns>
        /// Number of DTMs.
        /// </returns>
        int Count();
    }
}
