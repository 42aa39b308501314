/*
 * Supplies message texts as static get-only properties whose values come from nameof, which the
 * compiler turns into constant strings at build time. Nothing is looked up at run time, so a text
 * never varies with culture and no entry can be absent or fail to load. The class is internal, so
 * only this assembly and the two assemblies it names with InternalsVisibleTo can reach it.
 */
namespace MelmeNix.DtmRuntime.Fdt1.Resources
{
    /// <summary>
    /// Texts of the FDT 1.2 runtime (FrameProjectResources). The texts are not part of the sources: each resource returns its own
    /// name.
    /// </summary>
    internal static class FrameProjectResources
    {
        /// <summary>
        /// nameof reads only the identifier at compile time and never calls the getter, so a
        /// property that names itself does not recurse: ChannelProxyBase001 returns
        /// "ChannelProxyBase001".
        /// </summary>
        internal static string ChannelProxyBase001 => nameof(ChannelProxyBase001);
        internal static string ChannelProxyBase002 => nameof(ChannelProxyBase002);
        internal static string ChannelProxyBase003 => nameof(ChannelProxyBase003);
        internal static string ChannelProxyBase004 => nameof(ChannelProxyBase004);
        internal static string ChannelProxyBase005 => nameof(ChannelProxyBase005);
        internal static string ChannelProxyBase006 => nameof(ChannelProxyBase006);
        internal static string ChannelProxyBase007 => nameof(ChannelProxyBase007);
        /// <summary>
        /// No ResourceManager is consulted, so ClickHere returns the same 9-character text
        /// "ClickHere" under every CurrentUICulture.
        /// </summary>
        internal static string ClickHere => nameof(ClickHere);
        /// <summary>
        /// An identifier holds only letters, digits and underscores, never a brace, so
        /// string.Format with CommChannelProxy004 as its format returns "CommChannelProxy004"
        /// unchanged, ignores every argument and cannot raise a FormatException for a bad
        /// placeholder.
        /// </summary>
        internal static string CommChannelProxy004 => nameof(CommChannelProxy004);
        internal static string CommChannelProxy005 => nameof(CommChannelProxy005);
        internal static string CommChannelProxy006 => nameof(CommChannelProxy006);
        internal static string CommChannelProxy007 => nameof(CommChannelProxy007);
        internal static string CommChannelProxy008 => nameof(CommChannelProxy008);
        internal static string CommChannelProxy009 => nameof(CommChannelProxy009);
        internal static string CommChannelProxy010 => nameof(CommChannelProxy010);
        internal static string CommChannelProxy011 => nameof(CommChannelProxy011);
        internal static string CommChannelProxy013 => nameof(CommChannelProxy013);
        internal static string CommChannelProxy019 => nameof(CommChannelProxy019);
        internal static string CommChannelProxy020 => nameof(CommChannelProxy020);
        internal static string CommChannelProxy021 => nameof(CommChannelProxy021);
        internal static string CommChannelProxy022 => nameof(CommChannelProxy022);
        internal static string CommChannelProxy023 => nameof(CommChannelProxy023);
        internal static string CommChannelProxy024 => nameof(CommChannelProxy024);
        internal static string CommChannelProxy026 => nameof(CommChannelProxy026);
        /// <summary>
        /// Renaming a property with a refactoring tool also changes the text it returns, so any
        /// code that compares a stored text with the old name stops matching.
        /// </summary>
        internal static string DTMContainerMng002 => nameof(DTMContainerMng002);
        internal static string DTMContainerMng003 => nameof(DTMContainerMng003);
        internal static string DTMContainerMng004 => nameof(DTMContainerMng004);
        internal static string DTMContainerMng006 => nameof(DTMContainerMng006);
        internal static string DTMContainerMng007 => nameof(DTMContainerMng007);
        internal static string DTMContainerMng009 => nameof(DTMContainerMng009);
        internal static string DTMContainerMng010 => nameof(DTMContainerMng010);
        internal static string DTMContainerMng011 => nameof(DTMContainerMng011);
        internal static string DTMContainerMng012 => nameof(DTMContainerMng012);
        /// <summary>
        /// A nameof result is a constant string, so every get returns the same interned literal
        /// without allocating anything.
        /// </summary>
        internal static string DTMProxy001 => nameof(DTMProxy001);
        internal static string DTMProxy003 => nameof(DTMProxy003);
        internal static string DTMProxy004 => nameof(DTMProxy004);
        internal static string DTMProxy005 => nameof(DTMProxy005);
        internal static string DTMProxy006 => nameof(DTMProxy006);
        internal static string DTMProxy007 => nameof(DTMProxy007);
        internal static string DTMProxy008 => nameof(DTMProxy008);
        internal static string DTMProxy009 => nameof(DTMProxy009);
        internal static string DTMProxy012 => nameof(DTMProxy012);
        internal static string DTMProxy013 => nameof(DTMProxy013);
        internal static string DTMProxy014 => nameof(DTMProxy014);
        internal static string DTMProxy015 => nameof(DTMProxy015);
        internal static string DTMProxy016 => nameof(DTMProxy016);
        internal static string DTMProxy017 => nameof(DTMProxy017);
        internal static string DTMProxy021 => nameof(DTMProxy021);
        internal static string DTMProxy023 => nameof(DTMProxy023);
        internal static string DTMProxy025 => nameof(DTMProxy025);
        internal static string DTMProxy026 => nameof(DTMProxy026);
        internal static string DTMProxy027 => nameof(DTMProxy027);
        internal static string DTMProxy028 => nameof(DTMProxy028);
        internal static string DTMProxy029 => nameof(DTMProxy029);
        internal static string DTMProxy030 => nameof(DTMProxy030);
        internal static string DTMProxy031 => nameof(DTMProxy031);
        internal static string DTMProxy032 => nameof(DTMProxy032);
        internal static string DTMProxy033 => nameof(DTMProxy033);
        internal static string DTMProxy034 => nameof(DTMProxy034);
        /// <summary>
        /// Each property is static and get-only, so its text cannot be replaced at run time; a
        /// different text needs a rebuild.
        /// </summary>
        internal static string DTMProxy037 => nameof(DTMProxy037);
        internal static string DTMProxy040 => nameof(DTMProxy040);
        internal static string DTMProxy041 => nameof(DTMProxy041);
        internal static string DTMProxy042 => nameof(DTMProxy042);
        internal static string DTMProxy044 => nameof(DTMProxy044);
        internal static string DTMProxy045 => nameof(DTMProxy045);
        internal static string DTMProxy048 => nameof(DTMProxy048);
        internal static string DTMProxy050 => nameof(DTMProxy050);
        internal static string DTMProxy051 => nameof(DTMProxy051);
        internal static string DTMProxy055 => nameof(DTMProxy055);
        internal static string DTMProxy056 => nameof(DTMProxy056);
        internal static string DTMProxy057 => nameof(DTMProxy057);
        internal static string DTMProxy058 => nameof(DTMProxy058);
        internal static string DTMProxy059 => nameof(DTMProxy059);
        internal static string DTMProxy060 => nameof(DTMProxy060);
        internal static string DTMProxy061 => nameof(DTMProxy061);
        internal static string DTMProxy065 => nameof(DTMProxy065);
        internal static string DTMProxy066 => nameof(DTMProxy066);
        internal static string DTMProxy067 => nameof(DTMProxy067);
        internal static string DTMProxy069 => nameof(DTMProxy069);
        internal static string DTMProxy070 => nameof(DTMProxy070);
        internal static string DTMProxy071 => nameof(DTMProxy071);
        internal static string DTMProxy073 => nameof(DTMProxy073);
        internal static string DTMProxy074 => nameof(DTMProxy074);
        /// <summary>
        /// C# requires member names in a class to be unique, so no two properties here return the
        /// same text; a text such as DtmNotFound belongs to DtmListItemFdt1Resources and is not
        /// reachable through this class.
        /// </summary>
        internal static string DtmListItem009 => nameof(DtmListItem009);
        internal static string DtmListItem010 => nameof(DtmListItem010);
        internal static string FrameProjectBlankString => nameof(FrameProjectBlankString);
        internal static string FrameProjectColon => nameof(FrameProjectColon);
        /// <summary>
        /// Declaration order has no effect on any value; InvalidDtmTag stands before the
        /// InternalModuleProxy entries even though 'v' sorts after 't', so this list is not kept in
        /// ordinal order.
        /// </summary>
        internal static string InvalidDtmTag => nameof(InvalidDtmTag);
        internal static string InternalModuleProxy002 => nameof(InternalModuleProxy002);
        internal static string InternalModuleProxy003 => nameof(InternalModuleProxy003);
        internal static string InternalModuleProxy004 => nameof(InternalModuleProxy004);
        internal static string InternalModuleProxy005 => nameof(InternalModuleProxy005);
        internal static string ProcessChannelProxy004 => nameof(ProcessChannelProxy004);
        /// <summary>
        /// The 1 belongs to the identifier, so the text is "RunningFdt1DtmLimitIsTooLow" and
        /// carries no number from any caller.
        /// </summary>
        internal static string RunningFdt1DtmLimitIsTooLow => nameof(RunningFdt1DtmLimitIsTooLow);
        /// <summary>
        /// nameof keeps the identifier's casing exactly, so this text contains FDT1 in capitals
        /// while RunningFdt1DtmLimitIsTooLow contains Fdt1, and an ordinal comparison tells the two
        /// spellings apart.
        /// </summary>
        internal static string ShutdownOfAllFDT1DtmsStarted => nameof(ShutdownOfAllFDT1DtmsStarted);
    }
}
