/*
 * Ranks DTM lifetimes by a total priority: the sum of the values from a fixed list of strategies.
 * Each total is worked out once per DTM and kept in a dictionary for the life of this calculator,
 * so later changes in a DTM's state do not change its rank. Compare returns 1 when x has the
 * higher total, so an ascending sort lists lower-priority DTMs first.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project
{
    namespace DtmLifeTimeManagement
    {
        /// <summary>
        /// Class for calculating a DtmLife's priority.
        /// </summary>
        internal class DtmLifePriorityCalculator : IComparer<IDtmLifeTime>
        {
            private readonly List<ILifePriorityStrategy> _strategies;

            /// <summary>
            /// Cache of totals keyed by DTM; entries are never removed or refreshed.
            /// </summary>
            private readonly Dictionary<IDtmLifeTime, double> _totoalPriorities;

            /// <summary>
            /// Initializes a new instance of the <see cref="DtmLifePriorityCalculator"/> class.
            /// </summary>
            public DtmLifePriorityCalculator()
            {
                _strategies = new List<ILifePriorityStrategy>(CreateStrategies());

                _totoalPriorities = new Dictionary<IDtmLifeTime, double>();
            }

            #region IComparer<IDtmLifeTime> Members

            /// <summary>
            /// Compares the life priority of two DtmLifes
            /// </summary>
            /// <param name="x">The first DtmLife</param>
            /// <param name="y">The second DtmLife</param>
            /// <returns> -1: x &lt; y, +1: x &gt; y, 0: x = y</returns>
            public int Compare(IDtmLifeTime x, IDtmLifeTime y)
            {
                // The same instance is equal without computing any priority.
                if (ReferenceEquals(x, y))
                {
                    return 0;
                }

                double px = CalcTotoalPriority(x);
                double py = CalcTotoalPriority(y);

                double d = Math.Abs(px - py);
                // double.Epsilon is the smallest positive double, so this tolerance only merges
                // totals that differ by a few such units, e.g. near-zero totals built from
                // strategies that returned double.Epsilon.
                if (d < 10 * double.Epsilon)
                {
                    return 0;
                }

                return (px > py) ? 1 : -1;
            }

            #endregion

            public double CalcTotoalPriority(IDtmLifeTime dtm)
            {
                // A null DTM gets the lowest non-zero value and is not cached, since a Dictionary
                // cannot hold a null key.
                if (dtm == null)
                {
                    return double.Epsilon;
                }

                double totalPriority;

                if (_totoalPriorities.TryGetValue(dtm, out totalPriority))
                {
                    return totalPriority;
                }

                // Strategies receive this wrapper instead of the DTM itself; it implements
                // IDtmLifeTime.
                LifeTimeCache cache = new LifeTimeCache(dtm);

                // Adds the strategies' values in the order CreateStrategies lists them.
                totalPriority = _strategies.Sum(s => s.Calculate(cache));

                _totoalPriorities.Add(dtm, totalPriority);

                return totalPriority;
            }

            private static IEnumerable<ILifePriorityStrategy> CreateStrategies()
            {
                return new List<ILifePriorityStrategy>
                {
                    new HasActiveParentStrategy(),
                    new HasActiveChildStrategy(),
                    new RecentlyUsedStrategy()
                };
            }
        }

        internal class HasActiveParentStrategy : ILifePriorityStrategy
        {
            #region Fields

            /// <summary>
            /// As a float, 0.1f widens to about 0.10000000149 when returned as double.
            /// </summary>
            private const float HasActiveParentPriority = 0.1f;

            #endregion

            public double Calculate(IDtmLifeTime container)
            {
                if (!container.HasActiveParent)
                {
                    // Returns a tiny non-zero value instead of 0 when the DTM has no active
                    // parent.
                    return double.Epsilon;
                }

                return HasActiveParentPriority;
            }
        }
    }
}
