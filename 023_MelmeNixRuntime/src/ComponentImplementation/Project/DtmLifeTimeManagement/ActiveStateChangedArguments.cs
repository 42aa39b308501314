/*
 * Carries a DTM id together with its new active flag for active-state change events.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    internal class ActiveStateChangedArguments
    {
        public string DtmId { get; set; }
        public bool IsActive { get; set; }
    }
}
