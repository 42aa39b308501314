namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    /// <summary>
    /// This interface is an extension of Fdt.Master.ITopologyTable and has to be implemented by the Frame Application.
    /// The Frame Application implements this interface while it implements a database adapter. 
    /// Access to this interface is provided via IDatabase2.TopologyTable property.
    /// This topology interface provides read and write access to topology information as well as the 
    /// ability to add and remove topology nodes and communication interface nodes.
    /// This flat table structure allows an FDT Frame Application to step through all topology nodes of a project.
    /// </summary>
    public interface ITopologyTable2
    {
        /// <summary>
        /// Indexer to access topology records by node id.
        /// Frame allways uses null to access the last topology record.
        /// </summary>
        /// <param name="nodeId">Unique identifier of the topology node.</param>
        /// <returns>Record object.</returns>
        ITopologyRecord2 this[string nodeId] { get; }

        /// <summary>
        /// Property to provide a record interface.
        /// </summary>
        /// <param name="index">Record index.</param>
        /// <returns>Record interface.</returns>
        ITopologyRecord2 this[int index] { get; }

        /// <summary>
        /// Adds a new topology record to the table.
        /// </summary>
        /// <param name="nodeId">Unique identifier of the node to be added.</param>
        /// <returns>Created record.</returns>
        ITopologyRecord2 Add(string nodeId);

        /// <summary>
        /// Removes a topology node and releases the reference to the associated topology node database record.
        /// The associated database record as well as all its children will be released and removed from the database.
        /// </summary>
        /// <param name="nodeId">Unique identifier of the node to be removed.</param>
        void Remove(string nodeId);

        /// <summary>
        /// Returns the number of topology nodes contained.
        /// </summary>
        /// <returns>Number of nodes contained.</returns>
        int Count();
    }
}
