namespace Fdt.InteractionManagement
{
    /// <summary>
    /// Generates the ids of interactors, by which their log entries are told apart.
    /// </summary>
    internal interface IInteractionIdGenerator
    {
        uint GenerateInteractionId { get; }
    }
}
