/*
 * Common base of stored records: a per-user lock, change events and a way to announce data
 * changes.
 */
namespace MelmeNix.Runtime.Callbacks
{
    /// <summary>
    /// A lockable database record.
    /// </summary>
    public interface IDBRecord2
    {
        DBRecordEvents2 Events { get; }
        bool IsLocked { get; }
        /// <summary>
        /// Returns a success flag, and the out value names the lock holder.
        /// </summary>
        bool Lock(UserInformation userInformation, out UserInformation lockedByUser);
        void Unlock();
        void TriggerDataChangedEvent(string changedData, string changeInfo);
    }
}
