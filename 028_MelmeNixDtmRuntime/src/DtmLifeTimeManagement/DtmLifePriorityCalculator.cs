/*
 * Orders DTM lifetimes by a total priority, the sum of the values from HasActiveParentStrategy,
 * HasActiveChildStrategy and RecentlyUsedStrategy, computing each total once per lifetime instance
 * and caching it for later comparisons.
 */
namespace MelmeNix.DtmRuntime.DtmLifeTimeManagement {
    using System;
    using System.Collections.Generic;
    using System.Linq;
    
    internal class DtmLifePriorityCalculator : IComparer<IDtmLifeTime> {
        private readonly List<ILifePriorityStrategy> mStrategies;
        
        /// <summary>
        /// Totals per lifetime instance for as long as this comparer lives; a lifetime whose state
        /// changes keeps its first total.
        /// </summary>
        private readonly Dictionary<IDtmLifeTime, double> mPrioMap;
        
        public DtmLifePriorityCalculator() {
            this.mStrategies = new List<ILifePriorityStrategy>(GetStrategies());
            this.mPrioMap = new Dictionary<IDtmLifeTime, double>();
        }
        
        public int Compare(IDtmLifeTime a, IDtmLifeTime b) {
            if ((a == b)) {
                return 0;
            }
            double aPriority = this.CalcTotoalPriority(a);
            double bPriority = this.CalcTotoalPriority(b);
            // Totals closer than this tolerance compare equal; otherwise the higher total sorts
            // after the lower one, so an ascending sort puts the lowest priority first.
            if ((Math.Abs((aPriority - bPriority)) < 5E-323)) {
                return 0;
            }
            if ((aPriority > bPriority)) {
                return 1;
            }
            return -1;
        }
        
        public double CalcTotoalPriority(IDtmLifeTime lifeTImeManagement) {
            if ((lifeTImeManagement == null)) {
                // A null lifetime gets the smallest positive double instead of a computed total.
                return Double.Epsilon;
            }
            double totalPriority;
            if (this.mPrioMap.TryGetValue(lifeTImeManagement, out totalPriority)) {
                return totalPriority;
            }
            // The strategies read the lifetime through a LifeTimeCache wrapper, not directly.
            LifeTimeCache cache = new LifeTimeCache(lifeTImeManagement);
            totalPriority = this.mStrategies.Sum(a => a.Calculate(cache));
            this.mPrioMap.Add(lifeTImeManagement, totalPriority);
            return totalPriority;
        }

        private static IEnumerable<ILifePriorityStrategy> GetStrategies() {
            return new List<ILifePriorityStrategy> {
                        new HasActiveParentStrategy(), new HasActiveChildStrategy(), new RecentlyUsedStrategy()
            };
        }
    }
}
