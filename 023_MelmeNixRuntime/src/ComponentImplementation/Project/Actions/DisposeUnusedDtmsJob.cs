/*
 * Frees DTM containers that are not in use once more containers exist than a given limit. Execute
 * snapshots the inactive containers into LifeTimeCache objects and sorts the snapshots with
 * DtmLifePriorityCalculator. It then walks that order and releases the live container behind each
 * snapshot until the target count is reached.
 */
using System.Collections.Generic;
using System.Linq;
using MelmeNix.Runtime.ComponentImplementation.Project.DtmLifeTimeManagement;
using MelmeNix.Runtime.Exceptions;
using MelmeNix.Runtime.FdtInterop;

namespace MelmeNix.Runtime.ComponentImplementation.Project.Actions
{
    /// <summary>
    /// Job will release DTM not used for long time.
    /// By those DTM released, FDT Container will have enough resource for the following Parameter operaions.
    /// </summary>
    class DisposeUnusedDtmsJob
    {
        public DisposeUnusedDtmsJob(int runningDtmLimit)
        {
            _RunningDtmLimit = runningDtmLimit;
        }

        private readonly int _RunningDtmLimit;

        public void Execute(IEnumerable<IDtmLifeTime> containers, bool disposeAllUnused)
        {
            _AllContainers = new List<IDtmLifeTime>(containers);
            _NotUsedLtc = _AllContainers.Where((c) => !c.IsActive).Select<IDtmLifeTime, IDtmLifeTime>((c) => new LifeTimeCache(c)).ToList();
            _NotUsedLtc.Sort(new DtmLifePriorityCalculator());

            // With disposeAllUnused the target equals the total container count, so every inactive
            // container is a candidate. Otherwise only the excess over the limit is released: 12
            // containers and a limit of 8 give 4. A target of zero or less releases nothing.
            int releaseCount = _AllContainers.Count - (disposeAllUnused ? 0 : _RunningDtmLimit);
            ReleaseNotUsedDtms(releaseCount);
        }

        private void ReleaseNotUsedDtms(int toBeReleasedCount)
        {
            int releasedCount = 0;
            foreach (var lifeTimeCache in _NotUsedLtc)
            {
                if (releasedCount >= toBeReleasedCount) { return; }

                // A snapshot cannot be released itself, so the live container is found again by
                // SystemTag.
                var container = _AllContainers.Find((c) => c.SystemTag == lifeTimeCache.SystemTag);
                var released = ReleaseNotUsedDtm(container);
                if (released)
                {
                    ++releasedCount;
                }
            }
        }

        /// <summary>
        /// Release dtm currently it's not active. Return true if release succeed.
        /// </summary>
        private static bool ReleaseNotUsedDtm(IDtmLifeTime container)
        {
            // Activity is checked again on the live object because the snapshot may be stale. A
            // RuntimeFrameException from Release also counts as not released, so the loop moves on
            // to the next candidate.
            if (container.IsActive) { return false; }

            bool succeed = false;
            try
            {
                container.Release();
                succeed = true;
            }
            catch (RuntimeFrameException)
            {
            }
            return succeed;
        }

        private List<IDtmLifeTime> _AllContainers;
        private List<IDtmLifeTime> _NotUsedLtc;
    }
}
