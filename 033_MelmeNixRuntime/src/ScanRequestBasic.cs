using System;

namespace MelmeNix.Runtime
{
    /// <summary>
    /// A scan request independent of the FDT version: the protocol to scan and how.
    /// </summary>
    [Serializable]
    public class ScanRequestBasic
    {
        public enum ScanModeEnum
        {
            frontend,
            background
        }

        public ScanRequestBasic(Guid protocolId, ScanModeEnum scanMode)
        {
            ProtocolId = protocolId;
            ScanMode = scanMode;
        }

        public Guid ProtocolId { get; private set; }

        public ScanModeEnum ScanMode { get; private set; }
    }

    /// <summary>A version of a specification (major and minor number).</summary>
    [Serializable]
    public class SubVersion
    {
        public int Major { get; set; }

        public int Minor { get; set; }
    }

    /// <summary>Identifies a device type that a scan found.</summary>
    public interface IDTMDeviceTypeIdent
    {
    }
}
