namespace MelmeNix.Runtime.SessionManagement
{
    /// <summary>
    /// This interface provides - a collection of DTM-related device types - that is more explicit in the way it handles DeviceTypeInfo instances.
    /// </summary>
    internal interface IUnstableDTMList
    {
        /// <summary>
        /// Number of recorded unstable device types.
        /// </summary>
        int Count { get; }

        /// <summary>
        /// Returns if the lit already contains a DTM for the given provider.<para />
        /// If this function returns true, the <param name="ranking">ranking</param> reference is modified to the most recent state found to give you the opportunity to check for improvements.
        /// </summary>
        /// <param name="info">A DeviceTypeInfo no DTM cerrtainly did cause a crash before and therefore is unstable.</param>
        /// <param name="ranking">A previous or an upgraded ranking instance.</param>
        /// <returns><code>true</code> if the to-be-added DTM is unknown or no SureCrash element; otherwise <code>false</code></returns>
        bool Add(TypeInfoProvider info, out IDtmRanking ranking);
    }
}
