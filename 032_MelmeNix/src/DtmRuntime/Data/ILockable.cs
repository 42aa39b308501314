/*
 * Lock returns a bool and passes out a UserInformation, and the Locked and Unlocked events share
 * one handler type.
 */
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Data
{
  public delegate void LockedEventHandler(object sender, UserInformation userInfo);

  public interface ILockable
  {
    event LockedEventHandler Locked, Unlocked;

    bool IsLocked { get; }
    bool HoldsLock { get; }
    void Unlock();
    bool Lock(out UserInformation lockedByUser);
  }
}
