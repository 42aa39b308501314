/*
 * Event signature reporting whether memory optimization is now enabled.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    internal delegate void MemoryOptimizationSettingChangedEvent(object sender, bool enabled);
}
