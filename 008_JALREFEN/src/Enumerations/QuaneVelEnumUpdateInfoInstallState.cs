namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Specifies the install state of the object of the update information, e.g. the update info object of the drivers or device TEDDs.
    /// </summary>
    public enum QuaneVelEnumUpdateInfoInstallState
    {
        /// <summary>
        /// State of the update info object is unknown.
        /// </summary>
        ID_UNKNOWN = 0,
        /// <summary>
        /// The update info object is not install/registered.
        /// </summary>
        ID_NOT_INSTALLED,
        /// <summary>
        /// An older version of the update info object is in the update repository.
        /// </summary>
        ID_OLDER_VERSION_INSTALLED,
        /// <summary>
        /// The same version of the update info object is in the update repository.
        /// </summary>
        ID_SAME_VERSION_INSTALLED,
        /// <summary>
        /// An newer version of the update info object is in the update repository.
        /// </summary>
        ID_NEWER_VERSION_INSTALLED,
    }
}
