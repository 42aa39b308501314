using System.Globalization;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// IFrameProject provides exclusive access to a project to run DTMs in.
    /// </summary>
    public interface IFrameProject
    {
        /// <summary>
        /// Gets the DTMs in this project.
        /// </summary>
        IDTMList DTMs { get; }

        /// <summary>
        /// Gets the topology of this project.
        /// </summary>
        ITopology Topology { get; }

        /// <summary>
        /// Gets the user information of this project.
        /// </summary>
        UserInformation UserInfo { get; }

        /// <summary>
        /// Gets the data access mode of this project.
        /// </summary>
        DataAccessModeEnum DataAccessMode { get; }

        /// <summary>
        /// Gets the name of the project.
        /// </summary>
        string ProjectName { get; }

        /// <summary>
        /// Gets the ID of the project.
        /// </summary>
        string ProjectID { get; }

        /// <summary>
        /// Gets whether the project has an open transaction.
        /// </summary>
        bool HasOpenTransaction { get; }

        /// <summary>
        /// Gets the custom attributes of this project.
        /// </summary>
        ICustomAttributes CustomAttributes { get; }

        /// <summary>
        /// Gets the events of this project.
        /// </summary>
        IFrameProjectEvents Events { get; }

        /// <summary>
        /// Saves the project.
        /// </summary>
        void SaveProject(bool saveAll);

        /// <summary>
        /// Requests to dispose the project.
        /// </summary>
        void DisposeRequest(bool forced);

        /// <summary>
        /// Changes the culture of the project.
        /// </summary>
        void ChangeCulture(CultureInfo culture);
    }
}
