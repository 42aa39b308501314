/*
 * Scores a container by how recently it was accessed, measured against one UtcNow instant taken
 * when the strategy is created. Every container scored by the same instance is therefore compared
 * to the same moment, and a more recent access gives a higher score.
 */
using System;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement
{
    class RecentlyUsedStrategy : ILifePriorityStrategy
    {
        private readonly DateTime _checkingTime = DateTime.UtcNow;

        private const float ResentUsedPriorityBase = 0.4f;
        private const float InLineAccessedPriorityBase = 1.0f;

        public double Calculate(IDtmLifeTime container)
        {
            long ticksDelta = _checkingTime.Ticks - container.LastAccessUtcTime.Ticks;

            // Converting ticks (10,000 per millisecond) to milliseconds.
            // Adding 1 to avoid zero in the division.
            long delta = (ticksDelta / 10000) + 1;
            
            // For an access 1 s ago, delta is 1001 ms, so p1 ≈ 0.0999 and p2 ≈ 0.25. For p3 the
            // integer delta / 1000 is 1, giving ≈ 0.769. That makes p4 ≈ 0.204 and the total ≈
            // 0.304.
            double p1 = (1.0 / ((double)(delta / 100.0)) * InLineAccessedPriorityBase);
            double p2 = 1.0 / (Math.Log10(delta) + 1.0);
            double p3 = 1.0 / (Math.Log10(delta / 1000 + 1) + 1.0);

            double p4 = (p2 + p3) / 2 * ResentUsedPriorityBase;

            double p = p1 + p4;

            return p;
        }
    }
}
