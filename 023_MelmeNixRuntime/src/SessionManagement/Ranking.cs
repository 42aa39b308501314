/*
 * Holds crash statistics for a DTM: involved crashes, involved user interfaces and a crash risk.
 * CausesSureCrash treats a risk of 0.5 or more as certain, so 0.5 gives true and 0.49 gives false.
 */
namespace MelmeNix.Runtime.SessionManagement {
    internal sealed class Ranking : IDtmRanking {
        public Ranking(int involvedCrashs, int involvedUserInterfaces, float crashRisk) {
            InvolvedCrashes = involvedCrashs;
            InvolvedUserInterfaces = involvedUserInterfaces;
            CrashRisk = crashRisk;
        }

        public int InvolvedCrashes { get; set; }
        public int InvolvedUserInterfaces { get; set; }
        public float CrashRisk { get; set; }

        public bool CausesSureCrash() {
            return CrashRisk >= 0.5f;
        }
    }
}
