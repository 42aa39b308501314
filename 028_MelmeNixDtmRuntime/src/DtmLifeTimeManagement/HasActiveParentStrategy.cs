namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement
{
    /// <summary>
    /// An object without active parent has higher priority.
    /// </summary>
    internal class HasActiveParentStrategy : ILifePriorityStrategy
    {
        public HasActiveParentStrategy()
        {
        }
        /// <summary>
        /// Gives Epsilon with no active parent and 0.1 otherwise, half the active-child weight.
        /// </summary>
        public double Calculate(IDtmLifeTime dtm)
        {
            if (!dtm.HasActiveParent)
            {
                return double.Epsilon;
            }

            return 0.10000000149011612;
        }
    }
}
