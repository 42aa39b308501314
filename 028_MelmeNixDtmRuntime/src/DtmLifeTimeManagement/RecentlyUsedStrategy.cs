/*
 * Scores a DTM by how recently it was last accessed, measured against the time this strategy was
 * constructed.
 */
using System;

namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement
{
    internal class RecentlyUsedStrategy : ILifePriorityStrategy
    {
        private readonly DateTime _currentTime = DateTime.UtcNow;

        public RecentlyUsedStrategy()
        {
        }

        public double Calculate(IDtmLifeTime dtm)
        {
            // Example: for 0 ms elapsed, tickDiff is 1 and the score is 100 + 0.4 ≈ 100.4. For 999
            // ms elapsed, tickDiff is 1000 and the score is 0.1 + (0.25 + 0.769) / 2 × 0.4 ≈
            // 0.304.
            long tickDiff = (_currentTime.Ticks - dtm.LastAccessUtcTime.Ticks) / TimeSpan.TicksPerMillisecond + 1;

            double diffFactor = (1.0 / (tickDiff / (double)100) * 1);
            double LogFactor = (1.0 / (Math.Log10(tickDiff) + 1));
            double LogFactor2 = (1.0 / (Math.Log10((tickDiff / 1000) + 1) + 1));

            double AfterFactor = ((LogFactor + LogFactor2) / 2) * 0.4f;

            return diffFactor + AfterFactor;
        }
    }
}
