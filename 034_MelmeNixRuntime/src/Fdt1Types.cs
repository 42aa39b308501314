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
            always,

            // the FDT 1.2.1 values of Result_setChildBusAddresses/AssertDialog (written by name)
            AsDefinedInUiFunction,
            HideUiHeader
        }

        /// <summary>The bus address to set for a child DTM; a null address lets the parent DTM choose one.</summary>
        public ChildBusAddress(string busAddressString, string dtmId)
        {
            BusAddressString = busAddressString;
            DTMID = dtmId;
        }

        public string BusAddressString { get; private set; }

        public string DTMID { get; private set; }
    }

    /// <summary>One DTM entry of an FDT 1.2 DTM information category.</summary>
    public class DtmEntry
    {
        public DtmEntry(string progId, Fdt.Dtm.DtmCategory type, bool isDotNetClr2Dtm)
        {
            ProgId = progId;
            Type = type;
            IsDotNetClr2Dtm = isDotNetClr2Dtm;
        }

        public string ProgId { get; private set; }

        public Fdt.Dtm.DtmCategory Type { get; private set; }

        public bool IsDotNetClr2Dtm { get; private set; }
    }

    /// <summary>A range of bus addresses an FDT 1.2.1 scan is limited to.</summary>
    public class BusAddressRangesFdt1
    {
        public BusAddressRangesFdt1(string busAddressBegin, string busAddressEnd)
        {
            BusAddressBegin = busAddressBegin;
            BusAddressEnd = busAddressEnd;
        }

        public string BusAddressBegin { get; private set; }

        public string BusAddressEnd { get; private set; }
    }

    /// <summary>An FDT 1.2 scan request.</summary>
    public class ScanRequestFdt1 : ScanRequestBasic
    {
        public ScanRequestFdt1(Guid protocolId, ScanModeEnum scanMode)
            : base(protocolId, scanMode)
        {
            Ranges = new System.Collections.Generic.List<BusAddressRangesFdt1>();
            ScanMode = scanMode == ScanModeEnum.background ? Fdt.Communication.ScanMode.Background : Fdt.Communication.ScanMode.Frontend;
        }

        /// <summary>The FDT 1.2 scan request of a basic one (the whole bus, no ranges).</summary>
        public ScanRequestFdt1(ScanRequestBasic scanRequest)
            : this(scanRequest.ProtocolId, scanRequest.ScanMode)
        {
        }

        /// <summary>The FDT 1.2.1 scan mode (Refresh scans again and replaces the former result).</summary>
        public new Fdt.Communication.ScanMode ScanMode { get; set; }

        /// <summary>The bus address ranges to scan; empty for the whole bus.</summary>
        public System.Collections.Generic.List<BusAddressRangesFdt1> Ranges { get; private set; }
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
