/*
 * Callback signature that pairs a DTM id with a DTM item info list.
 */
namespace MelmeNix.Runtime
{
    public delegate void DTMDeviceDataListReadHandler(string dtmId, MelmeNix.Runtime.Xml.DTMItemInfoListXml itemInfoList);
}
