namespace JALREFEN.Enumerations
{
    /// <summary>
    /// Diagnosis states of a project node.
    /// </summary>
    public enum QuaneVelEnumProjectNodeDiagnosisState
    {
        /// <summary>
        /// status where the device or function has no detected diagnosis.
        /// </summary>
        DIAGNOSIS_ACTIVE = 0x00,
        /// <summary>
        /// status where the device has detected an ambiguous diagnosis.
        /// </summary>
        MAINTENANCE_REQUIRED = 0x01,
        /// <summary>
        /// status where the device has detected a malfunction and is no longer able to perform its specified function.
        /// </summary>
        FAILURE = 0x03,
        /// <summary>
        /// status where the device or function is potentially operating out of its specification, either because of an internal fault or because the process conditions are outside the application limits.
        /// </summary>
        OUT_OF_SPECIFICATION = 0x04,
        /// <summary>
        /// status where the output of the device does not represent process conditions either because the device is in manual mode or because it is simulating the output.
        /// </summary>
        CHECK_FUNCTION = 0x07,
        /// <summary>
        /// are those in which the device or function does not produce or support any diagnosis.
        /// </summary>
        DIAGNOSIS_PASSIVE = 0xFE,
        /// <summary>
        /// Not supporting diagnosis
        /// </summary>
        NOT_SUPPORTED = 0xFF
    }
}
