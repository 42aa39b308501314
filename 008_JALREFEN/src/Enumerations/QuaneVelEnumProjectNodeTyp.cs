namespace JALREFEN.Enumerations
{
    /// <summary>
    /// ID_DEVICE is 0 by implicit numbering, so an uninitialized field of this type reads as a
    /// device.
    /// </summary>
    public enum QuaneVelEnumProjectNodeTyp
    {
        /// <summary>
        /// The type of the project node is a device.We speak of a device node
        /// </summary>
        ID_DEVICE,
        /// <summary>
        /// The type of the project node is a channel. We speak of a channel node
        /// </summary>
        ID_CHANNEL
    }
}
