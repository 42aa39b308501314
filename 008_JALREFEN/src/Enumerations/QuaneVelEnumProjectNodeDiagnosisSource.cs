using System;

namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Diagnosis sources of a project node.
    /// </summary>
    public enum QuaneVelEnumProjectNodeDiagnosisSource
    {
        /// <summary>
        /// Not available
        /// </summary>
        NOT_AVAILABLE = 0x0000,
        /// <summary>
        /// Single device data access
        /// </summary>
        IDTM_SINGLE_DEVICE_DATA_ACCESS = 0x0001,
        /// <summary>
        /// Diagnosis provided by the protocol
        /// </summary>
        PROTOCOL = 0x0002,
        /// <summary>
        /// Diagnosis provided by the device
        /// </summary>
        DEVICE = 0x0004
    }
}
