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

        /// <summary>Imported DTMs keep the system tags of the import data instead of getting new ones.</summary>
        public bool KeepDtmSystemTags { get; set; }

        /// <summary>The import succeeds even when the DTM of an imported node is not installed.</summary>
        public bool SucceedEvenDtmNotInstalled { get; set; }
    }

    /// <summary>
    /// Options of a topology or DTM export.
    /// </summary>
    [Serializable]
    public class ExportBehavior
    {
        /// <summary>DTMs are exported even while they are online.</summary>
        public bool ExportEvenOnline { get; set; }
    }
}
