using System;
using System.Collections.Generic;
using System.Linq;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// HART comes as two protocols, HART (basic) and HART FSK; with the HART basic/FSK interoperability on, the
    /// runtime treats them as one. These helpers tell them apart and match them.
    /// </summary>
    public static class HartOperations
    {
        /// <summary>FDT protocol id of HART.</summary>
        public static readonly Guid HartBasic = FdtCategories.Hart;

        /// <summary>FDT protocol id of HART FSK.</summary>
        public static readonly Guid HartFsk = new Guid("{F5E7BD5F-6E8B-4C5B-9F3A-7F0C2E4A8B61}");

        public const string HartBasicName = "HART";

        public const string HartFskName = "HART FSK";

        public static bool IsHartBasic(this Guid protocolId)
        {
            return protocolId == HartBasic;
        }

        public static bool IsHartFsk(this Guid protocolId)
        {
            return protocolId == HartFsk;
        }

        public static bool IsHartBasicOrFsk(this Guid protocolId)
        {
            return IsHartBasic(protocolId) || IsHartFsk(protocolId);
        }

        public static bool IsHartBasic(this BusProtocol protocol)
        {
            return protocol != null && IsHartBasic(protocol.ProtocolId);
        }

        public static bool IsHartFsk(this BusProtocol protocol)
        {
            return protocol != null && IsHartFsk(protocol.ProtocolId);
        }

        public static bool IsHartBasicOrFsk(this BusProtocol protocol)
        {
            return protocol != null && IsHartBasicOrFsk(protocol.ProtocolId);
        }

        /// <summary>(FDT 3 runtime) The scan result is of a HART basic or HART FSK device.</summary>
        public static bool IsHartBasicOrFskDeviceScanInfo(Fdt.Dtm.DeviceScanInfo scanInfo)
        {
            return scanInfo != null && IsHartBasicOrFsk(scanInfo.ProtocolId);
        }

        /// <summary>(FDT 3 runtime) Sets the protocol of a HART scan result to HART basic or HART FSK; false when it is none.</summary>
        public static bool ChangeHartDeviceScanInfoBusProtocolId(Fdt.Dtm.DeviceScanInfo scanInfo, Guid protocolId)
        {
            if (!IsHartBasicOrFskDeviceScanInfo(scanInfo) || !IsHartBasicOrFsk(protocolId))
            {
                return false;
            }

            scanInfo.ProtocolId = protocolId;
            return true;
        }

        /// <summary>(FDT 2 runtime) Connects a HART basic request through HART FSK (the channel offers only that).</summary>
        public static void ChangeBusProtocolIdFromHartBasicToHartFsk(Fdt.Communication.ConnectRequest connectRequest)
        {
            connectRequest.ProtocolId = HartFsk;
        }

        /// <summary>
        /// True when a supported protocol fits a required one; HART basic and FSK fit each other.
        /// </summary>
        public static bool IsMatch(IEnumerable<BusProtocol> supported, IEnumerable<BusProtocol> required)
        {
            if (supported == null || required == null)
            {
                return false;
            }

            return supported.Any(s => required.Any(r => IsMatch(s, r)));
        }

        /// <summary>True when the protocols are the same, or both are HART (basic or FSK).</summary>
        public static bool IsMatch(BusProtocol supported, BusProtocol required)
        {
            if (supported == null || required == null)
            {
                return false;
            }

            return supported.ProtocolId == required.ProtocolId
                || (IsHartBasicOrFsk(supported.ProtocolId) && IsHartBasicOrFsk(required.ProtocolId));
        }
    }
}
