namespace MelmeNix.Runtime
{
    /// <summary>
    /// Configuration state of a scanned device.
    /// </summary>
    public enum configuredStateEnum
    {
        /// <summary>
        /// configuredAndPhysicallyAvailable is 0.
        /// </summary>
        configuredAndPhysicallyAvailable = 0,
        /// <summary>
        /// The spelling "configutred" is part of the contract and must be kept.
        /// </summary>
        configutredAndNotPhysicallyAvailable = 1,
        availableButNotConfigured = 2,
        notApplicable = 3,
    }
}
