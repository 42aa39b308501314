using System;

namespace MelmeNix.Runtime
{
  /// <summary>
  /// Contains Guids used for CATIDs.
  /// </summary>
  internal static class FdtCategories
  {
    #region Designtime

    #region Base types

    /// <summary>
    /// Symbolic ID for a BTM component category.
    /// </summary>
    internal const string Btm = "CATID_FDT_BTM";

    /// <summary>
    /// Symbolic ID for a BTM (.NET CLR2 component category.
    /// </summary>
    internal const string BtmDotNetClr2 = "CATID_FDT_BTM_NET_CLR2.0";

    /// <summary>
    /// Symbolic ID for a DTM component category.
    /// </summary>
    internal const string Dtm = "CATID_FDT_DTM";

    /// <summary>
    /// Symbolic ID for a DTM (.NET CLR2 component category.
    /// </summary>
    internal const string DtmDotNetClr2 = "CATID_FDT_DTM_NET_CLR2.0";

    #endregion

    #region Specific example DTMs

    /// <summary>
    /// Symbolic ID for a Device DTM component category.
    /// </summary>
    internal const string Device = "CATID_FDT_DEVICE";

    /// <summary>
    /// Symbolic ID for a Module DTM component category.
    /// </summary>
    internal const string Module = "CATID_FDT_MODULE";

    /// <summary>
    /// Symbolic ID for a Channel DTM component category.
    /// </summary>
    internal const string Channel = "CATID_FDT_CHANNEL";

    /// <summary>
    /// Symbolic ID for a ActiveX-based presentation component category.
    /// </summary>
    internal const string PresentationActiveXControl = "CATID_FDT_PRESENTATIONACTIVEXCONTROL";

    /// <summary>
    /// Symbolic ID for a presentation component category.
    /// </summary>
    internal const string Presentation = "CATID_FDT_PRESENTATION";

    #endregion

    #region Communication

    /// <summary>
    /// Symbolic ID for a master communication DTM component category.
    /// </summary>
    internal const string Communication = "CATID_FDT_COMMUNICATION";

    #endregion

    #endregion

    #region Runtime

    #region IDs

    /// <summary>
    /// Profibus-DPv0-Protocol ID.
    /// </summary>
    internal static readonly Guid ProfibusDpv0 = new Guid("036D1497-387B-11D4-86E1-00E0987270B9");

    /// <summary>
    /// True for either Profibus DP variant, DPv0 or DPv1, so callers can treat both as one family.
    /// DPv1 is declared further down; because both are static readonly fields read only when this
    /// method runs, declaration order does not matter here.
    /// </summary>
    internal static bool IsProfibusDpvx(Guid protocolId)
    {
      // Compares by Guid value. Any Guid outside these two, including Guid.Empty, gives false.
      return protocolId == ProfibusDpv0 || protocolId == ProfibusDpv1;
    }

    /// <summary>
    /// Symbolic ID for a Profibus DPv0 component category.
    /// </summary>
    internal const string ProfibusDpv0Symbolic = "CATID_FDT_PROFIBUS_DPV0";

    /// <summary>
    /// Hart-Protocol ID.
    /// </summary>
    internal static readonly Guid Hart = new Guid("036D1498-387B-11D4-86E1-00E0987270B9");

    /// <summary>
    /// Symbolic ID for a Hart component category.
    /// </summary>
    internal const string HartSymbolic = "CATID_FDT_HART";

    /// <summary>
    /// Profibus-DPv1-Protocol ID.
    /// </summary>
    internal static readonly Guid ProfibusDpv1 = new Guid("036D1499-387B-11D4-86E1-00E0987270B9");

    /// <summary>
    /// Symbolic ID for a Profibus DPv1 component category.
    /// </summary>
    internal const string ProfibusDpv1Symbolic = "CATID_FDT_PROFIBUS_DPV1";

    /// <summary>
    /// FF-H1-Protocol ID.
    /// </summary>
    internal static readonly Guid FfH1 = new Guid("036D1691-387B-11D4-86E1-00E0987270B9");

    /// <summary>
    /// FF-HSE-Protocol ID.
    /// </summary>
    internal static readonly Guid FfHse = new Guid("036D1692-387B-11D4-86E1-00E0987270B9");

    /// <summary>
    /// True for either Foundation Fieldbus transport, H1 or HSE. FfStandardBlockProtocol shares the
    /// same Guid pattern but is deliberately left out, so block-protocol IDs return false.
    /// </summary>
    internal static bool IsFfHx(Guid protocolId)
    {
      // Compares by Guid value, so only an exact match on one of the two IDs counts.
      return protocolId == FfH1 || protocolId == FfHse;
    }

    /// <summary>
    /// FF-Standard-Block-Protocol ID.
    /// </summary>
    internal static readonly Guid FfStandardBlockProtocol = new Guid("036D1693-387B-11D4-86E1-00E0987270B9");

    /// <summary>
    /// CIP DeviceNet Protocol ID.
    /// </summary>
    internal static readonly Guid CipDeviceNet = new Guid("19B91472-EDB9-4E8C-BB61-516EEC79C1C0");

    /// <summary>
    /// CIP ControlNet ID.
    /// </summary>
    internal static readonly Guid CipControlNet = new Guid("C290CE23-62EA-478C-97F2-97EFEC602E05");

    /// <summary>
    /// CIP CIP EthernetIP ID.
    /// </summary>
    internal static readonly Guid CipEthernetIp = new Guid("6CD80F51-019D-4E60-AEAC-B10144943B4B");

    /// <summary>
    /// PROFINET IO ID.
    /// </summary>
    internal static readonly Guid ProfiNetIo = new Guid("DFC98364-DAB8-493B-BB92-23B3F92FEBCD");

    /// <summary>
    /// Modbus TCP ID.
    /// </summary>
    internal static readonly Guid ModbusTcp = new Guid("59629A41-285F-11DB-A98B-0800200C9A66");

    /// <summary>
    /// SERCOS III ID.
    /// </summary>
    internal static readonly Guid SercosIii = new Guid("64DB607B-965C-420b-BB19-93FAE10279D5");

    /// <summary>
    /// AS-i ID.
    /// </summary>
    internal static readonly Guid Asi = new Guid("E9FB279E-F273-42d0-8242-84867E422213");

    /// <summary>
    /// IO-Link ID.
    /// </summary>
    internal static readonly Guid IoLink = new Guid("2C4CD8B8-D509-4ECB-94A7-019F12569C8B");

    /// <summary>
    /// INTERBUS ID.
    /// </summary>
    internal static readonly Guid Interbus = new Guid("78EC2481-5F52-431E-A86B-AED2C55DED4C");

    /// <summary>
    /// EtherCAT ID.
    /// </summary>
    internal static readonly Guid EtherCat = new Guid("F3D5F96F-BB67-4210-9A8A-0D98B4C426DA");

    #endregion

    #endregion
  }
}
