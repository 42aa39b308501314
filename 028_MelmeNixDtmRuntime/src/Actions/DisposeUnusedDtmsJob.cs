/*
 * Releases inactive DTMs, lowest computed life priority first, until the number released reaches
 * the container count minus the running limit, or the full container count when every unused DTM
 * should go.
 */
namespace MelmeNix.DtmRuntime.Actions {
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using MelmeNix.DtmRuntime.DtmLifeTimeManagement;
    using MelmeNix.Runtime.Exceptions;
    
    public class DisposeUnusedDtmsJob {
        private readonly int mRunningDtmLimit;
        
        private List<IDtmLifeTime> mContainers;
        
        private List<IDtmLifeTime> mReleaseCandidates;
        
        public DisposeUnusedDtmsJob(int runningDtmLimit) {
            this.mRunningDtmLimit = runningDtmLimit;
        }
        
        public void Execute(IEnumerable<IDtmLifeTime> containers, bool disposeAllUnused) {
            mContainers = new List<IDtmLifeTime>(containers);
            // Candidates are inactive containers wrapped in LifeTimeCache snapshots and sorted
            // ascending by DtmLifePriorityCalculator, so the lowest-priority one is tried first.
            mReleaseCandidates = mContainers.Where(a => !a.IsActive).Select<IDtmLifeTime, IDtmLifeTime>(a => new LifeTimeCache(a)).ToList();
            mReleaseCandidates.Sort(new DtmLifePriorityCalculator());
            // Example: 12 containers with a limit of 10 gives a target of 2 releases; with
            // disposeAllUnused the target is 12; 8 containers give -2, and nothing is released.
            int dtmsToDispose = (mContainers.Count - (disposeAllUnused ? 0 : this.mRunningDtmLimit));
            this.ReleaseDtms(dtmsToDispose);
        }
        
        private void ReleaseDtms(int dtmsToDispose) {
            int primaryReleasedDtmsCount = 0;
            foreach (IDtmLifeTime lifeTime in this.mReleaseCandidates) {
                if ((primaryReleasedDtmsCount >= dtmsToDispose)) {
                    return;
                }
                
                // Each snapshot is mapped back to its live container by system tag; only
                // successful releases count toward the target.
                if (ReleaseDtm(this.mContainers.Find(a => (a.SystemTag == lifeTime.SystemTag)))) {
                    primaryReleasedDtmsCount++;
                }
            }
        }
        
        private static bool ReleaseDtm(IDtmLifeTime lifeTimeManagement) {
            // Activity is checked again on the live container, since it may have changed after the
            // snapshot was taken.
            if (lifeTimeManagement.IsActive) {
                return false;
            }
            bool result = false;
            try {
                lifeTimeManagement.Release();
                result = true;
            } catch (RuntimeFrameException) {
            }
            // A RuntimeFrameException from Release counts as not released, and the loop moves on
            // to the next candidate.
            return result;
        }
    }
}
