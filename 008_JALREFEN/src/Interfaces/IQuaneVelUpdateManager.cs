using System;

namespace JALREFEN.Interfaces
{
    /// <summary>
    /// Let you manage the update process for QuaneVel
    /// </summary>
    public interface IQuaneVelUpdateManager : IQuaneVelDescriptor
    {
        /// <summary>
        /// Top-level update packages known to the manager. It is refreshed by BeginRefresh from the
        /// update server, and its contents may change after each refresh, so do not hold on to an
        /// old snapshot. The nullable LastUpdate is null until a refresh has loaded data. A package
        /// normally moves through start/resume, an optional pause, and install once downloaded.
        /// EndInstall returns void, so install failures must be read from the package's Error and
        /// InstallState.
        /// </summary>
        System.Collections.ObjectModel.ReadOnlyCollection<IQuaneVelUpdateInfo> Collection { get; }
        /// <summary>
        ///  Stops downloading of the specified package
        /// </summary>
        IAsyncResult BeginDiscardPackageDownload(IQuaneVelUpdateInfo package, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true if operation succeeded; otherwise false
        /// </returns>
        bool EndDiscardPackageDownload(IAsyncResult asyncResult);
        /// <summary>
        /// Gets an update info object based on given descriptor object
        /// </summary>
        /// <param name="sourceobject">
        /// the instance of a PACTare descriptor object
        /// </param>
        /// <returns>
        /// a update info instance of the given descriptor instance
        /// </returns>
        IQuaneVelUpdateInfo GetUpdateInfo(IQuaneVelDescriptor sourceobject);
        /// <summary>
        ///  Gets an update info object based on identifier
        /// </summary>
        /// <param name="infotype">
        ///  update info type (see QuaneVelEnumUpdateInfoType)
        /// </param>
        /// <param name="id">
        /// identifier of the desired update info object
        /// </param>
        /// <returns>
        /// a update info instance of the given type
        /// </returns>
        IQuaneVelUpdateInfo GetUpdateInfo(JALREFEN.Enumerations.QuaneVelEnumUpdateInfoType infotype, string id);
        /// <summary>
        /// Initiates the installation process of an downloaded update package
        /// </summary>
        IAsyncResult BeginInstall(IQuaneVelUpdateInfo package, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        void EndInstall(IAsyncResult asyncResult);
        /// <summary>
        /// Returns the timestamp of the last update of the update info which were loaded from the update server
        /// </summary>
        DateTime? LastUpdate { get; }
        /// <summary>
        /// Pauses downloading of the specified package
        /// </summary>
        IAsyncResult BeginPauseDownload(IQuaneVelUpdateInfo package, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true if pausing succeeded; otherwise false
        /// </returns>
        bool EndPauseDownload(IAsyncResult asyncResult);
        /// <summary>
        /// Loads or refreshes the lists of updates from the update server
        /// </summary>
        IAsyncResult BeginRefresh(bool verbose, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true if refresh succeeded; otherwise false
        /// </returns>
        bool EndRefresh(IAsyncResult asyncResult);
        /// <summary>
        /// Starts or resumes downloading of the specified package
        /// </summary>
        IAsyncResult BeginStartResumeDownload(IQuaneVelUpdateInfo package, AsyncCallback callback, object state);
        /// <summary>
        /// Waits until given asynchronous action is finished 
        /// </summary>
        /// <returns>
        /// true if resuming succeeded; otherwise false
        /// </returns>
        bool EndStartResumeDownload(IAsyncResult asyncResult);
        /// <summary>
        /// Gets invoked after an update state progress event
        /// </summary>
        event EventHandler<JALREFEN.EventArgs.QuaneVelEventBaseArgs> StateProgressChanged;
    }
}
