using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Options of a topology or DTM import.
    /// </summary>
    [Serializable]
    public class ImportBehavior
    {
        /// <summary>Imported DTMs are not started.</summary>
        public bool NotStartDtm { get; set; }
    }

    /// <summary>
    /// Options of a topology or DTM export.
    /// </summary>
    [Serializable]
    public class ExportBehavior
    {
    }
}
