using System;

namespace MelmeNix.Runtime.Utilities
{
    /// <summary>
    /// Helper class containing the FDT category constants (DTM).
    /// </summary>
    public static class FdtCategories
    {
        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Btm = "CATID_FDT_BTM";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string BtmDotNetClr2 = "CATID_FDT_BTM_NET_CLR2.0";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Dtm = "CATID_FDT_DTM";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string DtmDotNetClr2 = "CATID_FDT_DTM_NET_CLR2.0";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Device = "CATID_FDT_DEVICE";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Module = "CATID_FDT_MODULE";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Channel = "CATID_FDT_CHANNEL";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string PresentationActiveXControl = "CATID_FDT_PRESENTATIONACTIVEXCONTROL";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Presentation = "CATID_FDT_PRESENTATION";

        /// <summary>
        /// Defines the FDT categories (short form).
        /// </summary>
        public const string Communication = "CATID_FDT_COMMUNICATION";

        /// <summary>
        /// Symbolic category of the Profibus DP-V0 protocol.
        /// </summary>
        public const string ProfibusDpv0Symbolic = "CATID_FDT_PROFIBUS_DPV0";

        /// <summary>
        /// Symbolic category of the HART protocol.
        /// </summary>
        public const string HartSymbolic = "CATID_FDT_HART";

        /// <summary>
        /// Symbolic category of the Profibus DP-V1 protocol.
        /// </summary>
        public const string ProfibusDpv1Symbolic = "CATID_FDT_PROFIBUS_DPV1";

        /// <summary>
        /// Profibus DP-V0 DTM survive the scan procedure
        /// </summary>
        public static readonly Guid ProfibusDpv0 = new Guid("{71FF453A-E696-4FD7-B17D-88EE451D66D2}");

        /// <summary>
        /// Profibus DP-V1 DTM survive the scan procedure
        /// </summary>
        public static readonly Guid ProfibusDpv1 = new Guid("{2D2AB097-2361-4D94-A533-E8E05B9AC916}");

        /// <summary>
        /// HART DTM survide the scan procedure
        /// </summary>
        public static readonly Guid Hart = new Guid("{EC971C80-0C8F-4F59-92EA-F08A57E7B349}");

        /// <summary>
        /// The IsFfHx check covers this id together with FfHse.
        /// </summary>
        public static readonly Guid FfH1 = new Guid("{D3C7A488-D9E2-4CAE-B3BD-CBE3C6EFB63E}");

        public static readonly Guid FfHse = new Guid("{76A56999-C019-4A73-ACFB-A49E4C37C50F}");

        public static readonly Guid FfStandardBlockProtocol =
            new Guid("{D32F1676-47BD-461E-9C80-092D35EA5999}");

        public static readonly Guid CipDeviceNet = new Guid("{D716FD69-E73E-11D4-9C8A-00C04F010001}");

        public static readonly Guid CipControlNet = new Guid("{0DEBB8FD-823D-4715-BA36-167A4226C5F6}");

        public static readonly Guid CipEthernetIp = new Guid("{35F4DE32-3F4B-4820-AB3A-C6BC51B83F0F}");

        /// <summary>
        /// ProfiNet couldn't be a container, therefore the DTM survide the scan procedure.
        /// </summary>
        public static readonly Guid ProfiNetIo = new Guid("{9C8BCB75-8E8E-11D5-A392-00D0B71B371D}");

        public static readonly Guid ModbusTcp = new Guid("{15E6505A-A8C9-11d5-BA53-00D0B75E636A}");

        public static readonly Guid SercosIii = new Guid("{DB3CE6C1-ED8E-11D5-A3AD-00D0B71B371D}");

        public static readonly Guid Asi = new Guid("{D6BE9A41-EB9F-11D4-9C8E-00C04F010001}");

        /// <summary>
        /// Io-Link couldn't be a container, therefore the DTM survide the scan procedure.
        /// </summary>
        public static readonly Guid IoLink = new Guid("{08A45FBD-8983-4C12-B5DF-0A4A3D6914D0}");

        public static readonly Guid Interbus = new Guid("{4FDD96F2-F358-4a60-B2DA-A56FB08FCBB9}");

        public static readonly Guid EtherCat = new Guid("{9C8BCB73-8E8E-11D5-A392-00D0B71B371D}");

        /// <summary>
        /// FDT 1.2 parameter documents (DTM, BTM, system GUI label) and the bus protocol annexes' parameter schemas.
        /// </summary>
        public const string DtmParameterSchemaFile = "DTMParameterSchema.xml";
        public const string DtmParameterNamespace = "x-schema:DTMParameterSchema.xml";
        public const string BdtmParameterNamespace = "x-schema:BtmParameterSchema.xml";
        public const string DtmSystemGuiLabelNamespace = "x-schema:DTMSystemGuiLabelSchema.xml";
        public const string BPCipNamespace = "x-schema:FDTCIPDTMParameterSchema.xml";
        public const string BPCipEthernetIpNamespace = "x-schema:FDTCIPEthernetIPParameterSchema.xml";
        public const string BPFfH1Namespace = "x-schema:FdtFFH1ManagementSchema.xml";
        public const string BPProfiNetIoNamespace = "x-schema:FDTProfinetIOParameterSchema.xml";
        public const string BPInterbusNamespace = "x-schema:FDTInterbusParameterSchema.xml";
        public const string BPModbusTcpNamespace = "x-schema:FDTModbusTCPAddressSchema.xml";
        public const string BPGeneralNamespace = "x-schema:FDTModbusAddressSchema.xml";
        public const string BPSercosIiiNamespace = "x-schema:FDTSERCOSParameterSchema.xml";
        public const string BPAsNameSpace = "x-schema:FDTASInterfaceParameterSchema.xml";

        /// <summary>
        /// True for either Profibus DP-V0 or DP-V1.
        /// </summary>
        public static bool IsProfibusDpvx(Guid protocolId)
        {
            return protocolId == ProfibusDpv0 || protocolId == ProfibusDpv1;
        }
        /// <summary>
        /// True for either Foundation Fieldbus H1 or HSE.
        /// </summary>
        public static bool IsFfHx(Guid protocolId)
        {
            return protocolId == FfH1 || protocolId == FfHse;
        }
    }
}
