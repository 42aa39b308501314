/*
 * Event signature carrying the sender and a string naming the changed parameter.
 */
namespace MelmeNix.Runtime.Data
{
    internal delegate void DataChangedEventHandler(object sender, string parameter);
}
