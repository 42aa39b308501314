using System;

namespace MelmeNix.Runtime
{
    /// <summary>A bus address an FDT 1.2 communication DTM hands its child DTMs.</summary>
    public class ChildBusAddress
    {
        public enum ShowUserInterfaceEnum
        {
            never,
            ifNeeded,
            always
        }
    }

    /// <summary>One DTM entry of an FDT 1.2 DTM information category.</summary>
    public class DtmEntry
    {
    }

    /// <summary>An FDT 1.2 scan request.</summary>
    public class ScanRequestFdt1 : ScanRequestBasic
    {
        public ScanRequestFdt1(Guid protocolId, ScanModeEnum scanMode)
            : base(protocolId, scanMode)
        {
        }
    }

    /// <summary>The bitmaps of an FDT 1.2 device type, read from its device type XML.</summary>
    public class BitmapCollection
    {
        public BitmapCollection(string xmlDeviceTypeInfo)
        {
            XmlDeviceTypeInfo = xmlDeviceTypeInfo;
        }

        public string XmlDeviceTypeInfo { get; private set; }
    }
}
