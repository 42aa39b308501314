using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Snapshot of a node's diagnosis: where it came from, its state and when it was taken. Only
    /// getters are exposed, so a newer diagnosis arrives as a new instance. Compare TimeStamp to
    /// order two snapshots.
    /// </summary>
    public interface IQuaneVelProjectNodeDiagnosis
    {
        /// <summary>
        /// The diagnosis source
        /// </summary>
        Enumerations.QuaneVelEnumProjectNodeDiagnosisSource DiagnosisSource { get; }
        /// <summary>
        /// The actual diagnosis state
        /// </summary>
        Enumerations.QuaneVelEnumProjectNodeDiagnosisState State { get; }
        /// <summary>
        /// The timestamp of diagnosis
        /// </summary>
        DateTime TimeStamp { get; }
    }
}
