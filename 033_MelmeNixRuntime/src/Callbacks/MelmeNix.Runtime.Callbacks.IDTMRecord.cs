using System.Linq;

namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// This interface is an extension of Fdt.Dtm.IDTMRecord and has to be implemented by the Frame Application.
    /// Frame Application data access is optimized with this interface instance since only one database access
    /// will be necessary to load the complete DTM’s engineering data.
    /// </summary>
    public interface IDTMRecord2 : IDBRecord2
    {
        /// <summary>
        /// Unique identifier of a DTM device or DTM instance. See Fdt.Master.IDTMLibrary.GetDtmIdOfInstance.
        /// </summary>
        string DTMID
        {
            // The value is fixed for the lifetime of the record; the interface offers no setter,
            // so a record cannot be re-keyed to another DTM.
            get;
        }

        /// <summary>
        /// Helper object to assist the data exchange with the Frame Application (see IDTMInstanceData).
        /// </summary>
        IDTMInstanceData InstanceData
        {
            // Read-only: callers exchange instance data through this helper rather than replacing
            // it.
            get;
        }

        /// <summary>
        /// Saves specific data of a DTM in such a way that this data can be retrieved again when a project is re-opened.
        /// </summary>
        /// <param name="engineeringData">Specific DTM data to save to the persistence storage.</param>
        void SaveEngineeringData(byte[] engineeringData);

        /// <summary>
        /// Loads specific DTM data from the persistence storage of the Frame Application.
        /// This method will be called after the Frame Application has opened a project file or has created a new one (e.g. after adding a new DTM to the project).
        /// </summary>
        /// <returns>Specific DTM data. If this DTM is new, and therefore there are no specific data yet, null can be returned.</returns>
        byte[] LoadEngineeringData();

        /// <summary>
        /// Saves DTM specific custom attributes to the persistence storage of the Frame Application.
        /// </summary>
        /// <param name="customAttributesData">DTM specific custom attributes in XML format.</param>
        void SaveCustomAttributes(string customAttributesData);

        /// <summary>
        /// Loads DTM specific custom attributes from the persistence storage of the Frame Application.
        /// </summary>
        /// <returns>DTM specific custom attributes as a string in XML format. If none are available an empty string is returned.</returns>
        string LoadCustomAttributes();
    }
}
