namespace JALREFEN.Enumerations
{
    /// <summary>
    /// The interface enumeration specifies the possible change states of a device with respect to its original state at time of loading.
    /// </summary>
    public enum QuaneVelEnumDeviceChangeState
    {
        /// <summary>
        /// unknown device change state
        /// </summary>
        ID_DSTATE_UNKNOWN = 0x00,
        /// <summary>
        /// unchanged device change state
        /// </summary>
        ID_DSTATE_UNCHANGED = 0x01,
        /// <summary>
        /// changed device change state
        /// </summary>
        ID_DSTATE_CHANGED = 0x02

    }
}
