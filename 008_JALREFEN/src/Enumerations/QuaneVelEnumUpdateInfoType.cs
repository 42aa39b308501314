namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Specifies the type of the object of the update information, e.g. the update info object of the drivers or device TEDDs.
    /// </summary>
    public enum QuaneVelEnumUpdateInfoType
    {
        /// <summary>
        /// Other like manually appended update info objects.
        /// </summary>
        ID_OTHER = 0,
        /// <summary>
        /// The update mechanism of the QuaneVel application. This update info object has a well known name "QuaneVel.exe".
        /// </summary>
        ID_MANUFACTURER,
        /// <summary>
        /// A device specific TEDD or resource files to support several parameter files in a generic driver. <br/> The type of the update info object is retrieved from the Devlist.xml.
        /// </summary>
        ID_DTM,
    }
}
