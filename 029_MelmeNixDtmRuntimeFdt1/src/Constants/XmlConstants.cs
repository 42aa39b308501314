/*
 * XPath pieces for the FDT 1.2 function and parameter documents of modules.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>XPath expressions into the FDT 1.2 function and parameter documents of modules.</summary>
    internal static class XmlConstants
    {
        internal const string XmlPathNodeFunctions = "ns:FDT";
        internal const string XmlPathNodeChannelFunctions = "//ns:Functions[@moduleId='";
        internal const string Fdt122XmlPathNodeChannelFunctions = "//ns:StandardFunctions[@moduleId='";
        internal const string XmlPathNodeChannelFunctionsEndTag = "']";
        /// <summary>
        /// A relative path that returns the idref attributes of ChannelReference elements.
        /// </summary>
        internal const string XmlPathValue = ".//fdt:ChannelReference/@idref";
        internal const string XmlPathValueLinkTo = "//*[@moduleId='";
        internal const string XmlPathValueLinkToEndTag = "']";
    }
}
