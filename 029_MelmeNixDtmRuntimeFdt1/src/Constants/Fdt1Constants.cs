/*
 * Names and XPath fragments for reading the FDT 1.2 function document, its help documents and its
 * status and version nodes. The fragments match elements by local-name(), so they find them
 * whatever prefix or namespace the document uses.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Element and attribute names of the FDT 1.2 function document.</summary>
    internal static class Fdt1Constants
    {
        internal const string Function = "Function";
        internal const string StandardFunction = "StandardFunction";
        internal const string HelpDocument = "Document";
        internal const string HelpDocumentID = "path";
        internal const string ElementFunction_AttrFuncID = "*[local-name()='FDT']//*[local-name()='Function'][@functionId='";
        internal const string ElementStandardFunction_AttrFuncID = "*[local-name()='FDT']//*[local-name()='StandardFunction'][@functionId='";
        internal const string AttrBodyEnd_Slash = "']";
        internal const string ElementHelpDocument = "*[local-name()='FDT']//*[local-name()='Document']";
        internal const string StatusAnyNode = "Status";
        internal const string IsChecked = "checked";
        internal const string ForceToOpenUiAttribute = "forceToOpenUi";
        internal const string FetchInformationFromDevice = "ns:FDT/ns:DtmInfo/fdt:VersionInformation";
    }
}
