/*
 * Operation phases with explicit values from 0 to 5, where notSupported is 4 and service is 5.
 */
namespace MelmeNix.Runtime
{
    /// <summary>
    /// Operation phase.
    /// </summary>
    public enum OperationPhaseEnum
    {
        none = 0,
        engineering = 1,
        commissioning = 2,
        runtime = 3,
        notSupported = 4,
        service = 5,
    }
}
