/*
 * Event signature passing the sender and the user information of a lock change.
 */
namespace MelmeNix.Runtime.Data
{
    internal delegate void LockedEventHandler(object sender, UserInformation userInfo);




}
