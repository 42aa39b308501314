using System;

namespace MelmeNix.Runtime.Callbacks
{
    /// <version>
    /// FDT-Version: 6.0 or later.
    /// </version>
    /// <summary>
    /// This interface is an extension of Fdt.IDBRecord and has to be implemented by the Frame Application.
    /// The Frame Application has to provide this interface instance whenever the database
    /// adapter's Fdt.Master.IDatabase2.ProjectRecord property is accessed. This record is used to
    /// store/load DTM engineering and to provide access to the tables. Furthermore to store/load custom data
    /// attributes which are not modelled with the FDT interfaces e.g. project status information.
    /// Custom attributes are stored in XML format.
    /// The Frame Application is freed to decide which attribute data of the project have to be exchanged
    /// directly via interface calls/events and which attributes have to be stored using
    /// IProjectRecord2.SaveCustomAttributes and IProjectRecord2.LoadCustomAttributes. The Frame
    /// Application is responsible to managing the custom attributes.
    /// </summary>
    public interface IProjectRecord2 : IDisposable, IDBRecord2
    {
        /// <summary>
        /// Name of the project, this property is used to set and get a new project name.
        /// The name is provided in a human readable text format.
        /// </summary>
        string ProjectName { get; }

        /// <summary>
        /// Is set by Frame during creation and is used by DTMs to store individual data.
        /// </summary>
        string BulkDataRootPath { get; }

        /// <summary>
        /// Unique project identifier, it is identical for all devices belonging to a dedicated project.
        /// </summary>
        string ProjectID { get; }

        /// <summary>
        /// Provide access to the DTM table and is identical with the one used in the connection point IDatabase2.
        /// </summary>
        IDTMTable2 DTMTable { get; }

        /// <summary>
        /// Provide access to the topology table that identical with the one used in the connection point IDatabase2.
        /// </summary>
        ITopologyTable2 TopologyTable { get; }

        /// <summary>
        /// Saves DTM engineering related data in the database adapter's ProjectRecord.
        /// </summary>
        /// <param name="projectData">Project data.</param>
        void SaveEngineeringData(byte[] projectData);

        /// <summary>
        /// Loads DTM engineering related data of the database adapter ProjectRecord.
        /// </summary>
        /// <returns>Project data.</returns>
        byte[] LoadEngineeringData();

        /// <summary>
        /// Saves custom attributes in the database adapter's ProjectRecord.
        /// </summary>
        /// <param name="xmlCustomAttributes">Custom attributes in XML data format.</param>
        void SaveCustomAttributes(string xmlCustomAttributes);

        /// <summary>
        /// Loads custom attributes from the database adapter ProjectRecord.
        /// </summary>
        /// <returns>Custom attributes in XML data format.</returns>
        string LoadCustomAttributes();
    }

}
