namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// This interface is an extension of Fdt.Dtm.IDTMTable and has to be implemented by the Frame Application.
    /// It represents the DTM table of the database adapter’s interface structure.
    /// The purpose of the DTM table interface is to provide access to the DTMs and their implementation in FDT.
    /// Each element is associated with a DTM ID which identifies the specific DTM.
    /// </summary>
    public interface IDTMTable2
    {
        /// <summary>
        /// Indexer to access DTM records by DTM device id.
        /// Frame allways uses null to access the last DTM.
        /// </summary>
        /// <param name="dtmId">Unique identifier of the DTM.</param>
        /// <returns>Record object.</returns>
        IDTMRecord2 this[string dtmId] { get; }

        /// <summary>
        /// Property to provide a DTM record interface.
        /// </summary>
        /// <param name="index">Record index.</param>
        /// <returns>DTM record interface.</returns>
        IDTMRecord2 this[int index] { get; }

        /// <summary>
        /// Adds a new DTM to the database adapter's interface structure.
        /// </summary>
        /// <param name="dtmId">Unique identifier of the new DTM.</param>
        /// <returns>Created DTM record.</returns>
        IDTMRecord2 Add(string dtmId);

        /// <summary>
        /// Remove a DTM record.
        /// The associated DTM database record will be released and removed from the database.
        /// </summary>
        /// <param name="dtmId">Unique identifier of the DTM to be removed.</param>
        void RemoveDTM(string dtmId);

        /// <summary>
        /// Returns the number of DTMs contained.
        /// </summary>
        /// <returns>Number of DTMs contained.</returns>
        int Count();
    }
}
