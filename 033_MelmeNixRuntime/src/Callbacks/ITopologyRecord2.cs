using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    /// <summary>
    /// This interface is an extension of Fdt.Master.ITopologyRecord and has to be implemented by the Frame Application.
    /// The purpose of the Frame Application’s topology record interface is to store/load individual
    /// topology data in the Frame Application’s persistence storage.
    /// An instance of this interface is created by calling the Fdt.Master.ITopologyTable.Add
    /// interface method.
    /// </summary>
    public interface ITopologyRecord2 : IDBRecord2
    {
        /// <summary>
        /// Node identifier
        /// </summary>
        string NodeID
        {
            // The node id is read-only, fixed when the record is created through the topology
            // table's Add method, so a record always keeps the node id it was added under.
            get;
        }

        /// <summary>
        /// Saves specific master data of a project in such a way that this data can be retrieved again when a project is re-opened.
        /// </summary>
        /// <param name="engineeringData">Topology data to save to the persistence storage</param>
        void SaveEngineeringData(byte[] engineeringData);

        /// <summary>
        /// Loads the specific topology data from the persistence storage of the Frame Application. 
        /// This interface method will be called after the Frame Application has opened a project file 
        /// or has created a new one (e.g. after adding a new topology record).
        /// </summary>
        /// <returns>Specific topology record data</returns>
        byte[] LoadEngineeringData();

        /// <summary>
        /// Saves topology record custom attributes to the persistence storage of the Frame Application.
        /// </summary>
        /// <param name="customAttributesData">Topology record custom attributes in XML format.</param>
        void SaveCustomAttributes(string customAttributesData);

        /// <summary>
        /// Loads topology record custom attributes from the persistence storage of the Frame Application.
        /// </summary>
        /// <returns>Topology record custom attributes as a string in XML format. If none are available an empty string is returned.</returns>
        string LoadCustomAttributes();


    }
}
