/*
 * Event signature naming the user, the changed data and its change information.
 */
namespace MelmeNix.Runtime.Data
{
    internal delegate void RecordChangedEventHandler(object sender, UserInformation userInfo, string changedData, string changeInfo);
}
