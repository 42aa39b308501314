/*
 * Callback signature that pairs a DTM id with an item list that is read or written.
 */
using MelmeNix.Runtime.Xml;

namespace MelmeNix.Runtime
{
    public delegate void DTMDeviceDataReadWriteHandler(string dtmId, DTMItemListXml itemList);
}
