/*
 * Holds COM constants in string form: two display labels, braced interface GUID strings and an
 * MSXML ProgID.
 */
namespace MelmeNix.Runtime.ComponentImplementation.Utilities
{
    internal static class ComEnvironmentInfo
    {
        internal const string Fdt100 = "Fdt100 Component" ;
        internal const string IDtmGuid = "{036D1481-387B-11D4-86E1-00E0987270B9}";
        internal const string IBtmActiveXControlGuid = "{0E0418B4-9BC6-4A28-B980-5D3E7F457E4F}";
        internal const string IDtmActiveXControlGuid = "{036D1486-387B-11D4-86E1-00E0987270B9}";
        internal const string IFdtContainerGuid = "{036D1487-387B-11D4-86E1-00E0987270B9}";
        internal const string Msxml = "MSXML component";
        /// <summary>
        /// Version-specific ProgID of the MSXML 6.0 DOMDocument class.
        /// </summary>
        internal const string MSXML2ProgId = "Msxml2.DOMDocument.6.0" ;
    }
}
