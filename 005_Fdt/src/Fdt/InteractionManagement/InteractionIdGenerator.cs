namespace Fdt.InteractionManagement
{
    /// <summary>
    /// The interaction id generator.
    /// </summary>
    internal class InteractionIdGenerator : IInteractionIdGenerator
    {
        /// <summary>
        /// The interaction id generator.
        /// </summary>
        private uint _interactionIdGenerator;

        /// <summary>
        /// Gets the a new generated interaction id.
        /// </summary>
        public uint GenerateInteractionId
        {
            get
            {
                // Post-increment, so the first id is 0 and then 1, 2 and so on; after
                // uint.MaxValue it wraps to 0, since unchecked arithmetic is the C# default. The
                // increment is not atomic.
                uint newGeneratedId = _interactionIdGenerator++;
                return newGeneratedId;
            }
        }
    }
}
