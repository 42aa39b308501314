/*
 * Storage contract for reaching the DTM catalog record and for creating, opening or deleting named
 * project records on behalf of a user.
 */
namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// Database adapter for the DTM catalog and projects.
    /// </summary>
    public interface IDBAdapter2
    {
        IDTMCatalogRecord2 GetDtmCatalogRecord();
        IProjectRecord2 CreateNewProjectRecord(string projectName, UserInformation userInformation);
        /// <summary>
        /// Besides the record, the out array reports the users competing for the same project.
        /// </summary>
        IProjectRecord2 GetProjectRecord(string projectName, UserInformation userInformation, DataAccessModeEnum dataAccessMode, out UserInformation[] competitiveUser);
        void DeleteProjectRecord(string projectName);
    }
}
