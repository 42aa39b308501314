/*
 * Turns a short bus category code into a name for display. The single method uppercases the code
 * with the invariant culture, matches it against a fixed set of cases and returns that case's
 * name. A null code gives null, and any code that matches no case comes back exactly as passed in,
 * so the caller always gets a string to show for non-null input.
 */
using System;

namespace MelmeNix.Runtime.Tools
{
    /// <summary>
    /// Holds no state, so it needs no instance or setup, and each result depends only on the
    /// argument string.
    /// </summary>
    public static class HumanReadableNameResolver
    {
        // IEC61158-2:2010 protocol codes, as Mnemotechnical codes from DIN EN 50170-2:1998, table 2
        public static string GetWellKnownNameForBusCategory(string busCategory)
        {
            // Null is returned as null here because the uppercase call below would throw on it; an
            // empty string is not caught here, matches no case and is returned as the empty
            // string.
            if (busCategory == null)
                return null;

            switch (busCategory.ToUpper(System.Globalization.CultureInfo.InvariantCulture))
            {
                // Every case label must be written in upper case, since a lower-case label could
                // never equal the uppercased input; a duplicate label does not compile, so each
                // code maps to one name.
                case "CFIEA":
                    return "CC-Link IE Field (Adaptive)";
                case "CFIEF":
                    return "CC-Link IE Field (32 Mbit/s)";
                // For a few codes the name equals the code, so "cstar" returns "CSTAR" in upper
                // case, while an unknown code keeps the caller's casing.
                case "CSTAR":
                    return "CSTAR";
                case "CANOP":
                    return "CANopen";
                case "DEVNT":
                    return "DeviceNet";
                case "DIRA0":
                    return "Direct_199";
                case "DIRA1":
                    return "Direct_40.5";
                case "DIRA2":
                    return "Direct_27.1";
                case "DLRDP":
                    return "DLR Device Protocol (DDP)";
                case "EC_LW":
                    return "EtherCAT Automation Protocol (loop wiring)";
                case "EC_PE":
                    return "EtherCAT Automation Protocol (power over Ethernet)";
                case "ETHHD":
                    return "EtherNet/IP";
                case "ETHRD":
                    return "ModbusTCP";
                case "ETLIN":
                    return "Ether/MTS";
                case "FLINK":
                    return "FL-net";
                case "FLNDH":
                    return "FL-net (high speed)";
                case "FLNDL":
                    return "FL-net (low speed)";
                case "FLNTT":
                    return "FL-net (time-transfer)";
                case "HDWIP":
                    return "MODBUS/HDWIP (Hart)";
                case "HSINT":
                    return "HSN";
                case "INTBU":
                    return "Interbus";
                case "JCIP1":
                    return "CC-Link";
                case "JCIP2":
                    return "CompoBus/D";
                case "JCIP3":
                    return "CompoNet";
                case "JCIP5":
                    return "PROFIBUS DP";
                case "JCIP6":
                    return "PROFIBUS PA";
                case "MAP27":
                    return "TCP/IP MAP 2.7";
                case "MAP30":
                    return "TCP/IP MAP 3.0";
                case "MBR_E":
                    return "Modbus-RTU plus";
                case "MBT_P":
                    return "Modbus-ASC/ASCII plus";
                case "MBT_S":
                    return "Modbus-ASC/ASCII (special)";
                case "MBT_X":
                    return "Modbus-ASC/ASCII";
                case "MBTCP":
                    return "Modbus-TCP";
                case "MBTXX":
                    return "Modbus (without the specification of physical type)";
                case "MELTR":
                    return "MelsecNet (Ver.II)";
                case "MELSC":
                    return "Melsec (Ver.I) /B";
                case "MODBU":
                    return "Modbus-RTU/ASC/ASCII";
                case "MV230":
                    return "MVB EN 50170-3:1998 clause2";
                case "MV245":
                    return "MV245";
                case "MVFS5":
                    return "MVB EN 50170-3:1998 clause 5";
                case "NETWM":
                    return "Elektra";
                case "OPCEA":
                    return "OPCE-Adaptive (100 MBit/s or more, adaptively changes the communication cycle in accordance with the amount of network data and the network configuration)";
                case "OPCEQ":
                    return "OPCE-QoS (100 MBit/s or more, determines the communication bandwidth of a class 2 device so that the communication cycle is not changed by the number of nodes)";
                case "PNIRT":
                    return "PROFINET (IRTclass; PROFINET IO)";
                case "PNRTC":
                    return "PROFINET (RTClass; PROFINET IO}";
                case "PNTCP":
                    return "PROFINET (TCPclass; PROFINET-CBA)";
                case "PSOFT":
                    return "P-Net";
                case "PSOP0":
                    return "P-Net (tYear I - RS 485 differential voltage)";
                case "PSOP1":
                    return "PROFIBUS PA (Year IEC 61158-2:2003)";
                case "PSOP2":
                    return "P-Net (tYear II -- Optical Interface)";
                case "PWLNK":
                    return "DATA HIGHWAY";
                case "QM_S1":
                    return "QMaster S1";
                case "QM_S3":
                    return "QMaster S3";
                case "QM_S5":
                    return "QMaster S5";
                case "RAPID":
                    return "RAPIEnet";
                case "SEBUS":
                    return "SYSTEM BUS of Wing Mayek\u00c3\u00a6";
                case "SERIA":
                    return "Serial Transmission";
                case "SFDMB":
                    return "SFDMB";
                case "SITPD":
                    return "SITP-D";
                case "SITPL":
                    return "SITP-L";
                case "SITPS":
                    return "SITP-S";
                case "SNETR":
                    return "SERCOS Interface";
                case "SSTLK":
                    return "SmartSceneLink";
                case "T_BUS":
                    return "TSO-Bus";
                case "TCNET":
                    return "TCNET (Toshiba Machine CC-Netwotk)";
                case "VN_VC":
                    return "Vnet-Standard";
                case "VN_VX":
                    return "Vnet-Extension";
                default:
                    break;
            }

            // The original argument is returned, not the uppercased copy, so an unlisted "abc12"
            // comes back as "abc12". A result equal to the input does not by itself mean the code
            // was unknown, since "CSTAR" also returns itself.
            return busCategory;
        }
    }
}
