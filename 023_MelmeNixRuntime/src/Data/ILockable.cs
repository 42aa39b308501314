using MelmeNix.Runtime.Exceptions;

namespace MelmeNix.Runtime.Data
{
    /// <summary>
    /// Cooperative lock shared between users of the same record.
    /// </summary>
    internal interface ILockable
    {
        event LockedEventHandler Locked;
        event LockedEventHandler Unlocked;

        /// <summary>
        /// IsLocked is true when anyone holds the lock; HoldsLock only when the caller does.
        /// </summary>
        bool IsLocked { get; }

        bool HoldsLock { get; }

        /// <summary>
        /// This method holds and blocks the thread till the data are locked.
        /// </summary>
        /// <param name="lockedByUser"></param>
        /// <returns></returns>
        bool Lock(out UserInformation lockedByUser);

        /// <summary>
        /// Call this only after a successful Lock.
        /// </summary>
        void Unlock();
    }
}
