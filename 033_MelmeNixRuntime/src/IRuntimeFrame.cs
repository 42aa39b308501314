/*
 * Entry interface of the frame. Start takes an environment, a user and a log listener; the frame
 * then hands out DTM catalogs and creates or opens projects. Each overload pair differs only in
 * whether a UserInformation is passed. DisposeRequest asks the frame to end, and RuntimeFactory
 * supplies type info providers.
 */
using MelmeNix.Runtime.Callbacks;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// Entry point to the frame: gives access to the DTM catalog and to projects.
    /// </summary>
    public interface IRuntimeFrame
    {
        IRuntimeFactory RuntimeFactory { get; }
        UserInformation UserInfo { get; set; }
        IRuntimeFrameEvents Events { get; }
        void Start(IEnvironment environment, UserInformation userInfo, ILogEventListener logEventListener);
        void DisposeRequest(bool forced);
        /// <summary>
        /// The requested access mode governs what the returned catalog allows later.
        /// </summary>
        IDTMCatalog GetDTMCatalog(DataAccessModeEnum requestedAccessMode, UserInformation userInformation, ILogEventListener logEventListener);
        IDTMCatalog GetDTMCatalog(DataAccessModeEnum requestedAccessMode, ILogEventListener logEventListener);
        IFrameProject CreateProject(string projectName, IEnvironment environment, UserInformation userInformation, ILogEventListener logEventListener);
        IFrameProject CreateProject(string projectName, IEnvironment environment, ILogEventListener logEventListener);
        /// <summary>
        /// The out array lists the users competing for the project, matching
        /// IDBAdapter2.GetProjectRecord.
        /// </summary>
        IFrameProject OpenProject(string projectName, IEnvironment environment, DataAccessModeEnum requestedAccessMode, UserInformation userInformation, out UserInformation[] competitiveUsers, ILogEventListener logEventListener);
        IFrameProject OpenProject(string projectName, IEnvironment environment, DataAccessModeEnum requestedAccessMode, out UserInformation[] competitiveUsers, ILogEventListener logEventListener);
    }
}
