namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement
{
    /// <summary>
    /// An object without active child has higher priority..
    /// </summary>
    internal class HasActiveChildStrategy : ILifePriorityStrategy
    {
        /// <summary>
        /// Gives Epsilon, the smallest positive double, with no active child and 0.2 otherwise.
        /// </summary>
        public double Calculate(IDtmLifeTime dtm)
        {
            if (!dtm.HasActiveChild)
            {
                return double.Epsilon;
            }

            return 0.20000000298023224;
        }
    }
}
