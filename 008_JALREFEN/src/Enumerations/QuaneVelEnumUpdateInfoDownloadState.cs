namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Specifies whether the object of the update information is downloaded or not, e.g. the update info object of the drivers or device TEDDs.
    /// </summary>
    public enum QuaneVelEnumUpdateInfoDownloadState
    {
        /// <summary>
        /// Object is not downloaded.
        /// </summary>
        ID_NOT_DOWNLOADED = 0,
        /// <summary>
        /// Download of object is running
        /// </summary>
        ID_DOWNLOADING,
        /// <summary>
        /// Downloaded of object is paused
        /// </summary>
        ID_PAUSED,
        /// <summary>
        /// Object is downloaded and available in the update repository.
        /// </summary>
        ID_AVAILABLE,
    }
}
