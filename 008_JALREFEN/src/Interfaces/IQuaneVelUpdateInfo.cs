/*
 * Read-only view of one update package as a descriptor, exposing its identity, installed and local
 * versions, install and download state, progress and last error, plus an event for watching
 * changes.
 */
using System;
using System.Collections.ObjectModel;

using JALREFEN.Enumerations;
using JALREFEN.EventArgs;

namespace JALREFEN.Interfaces
{
    public interface IQuaneVelUpdateInfo : IQuaneVelDescriptor
    {
        QuaneVelEnumUpdateInfoType UpdateInfoType { get; }
        string Name { get; }
        string Vendor { get; }
        string TypeId { get; }
        QuaneVelEnumUpdateInfoInstallState InstallState { get; }
        /// <summary>
        /// Nullable, so an update info can report no install date at all.
        /// </summary>
        DateTime? InstallVersionDate { get; }
        string InstallVersion { get; }
        string LocalVersion { get; }
        string VersionDescription { get; }
        string VersionLink { get; }
        QuaneVelEnumUpdateInfoDownloadState DownloadState { get; }
        string Error { get; }
        DateTime? ErrorDate { get; }
        float DownloadProgress { get; }
        /// <summary>
        /// Items have this same interface type, so update infos can nest into a tree.
        /// </summary>
        ReadOnlyCollection<IQuaneVelUpdateInfo> Collection { get; }
        event EventHandler<QuaneVelEventBaseArgs> StateProgressChanged;

    }
}
