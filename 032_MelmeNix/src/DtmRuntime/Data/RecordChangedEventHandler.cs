/*
 * Event delegate passing the acting user and two change-description strings.
 */
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Data
{
  public delegate void RecordChangedEventHandler(object sender, UserInformation userInfo, string changedData, string changeInfo);
}
