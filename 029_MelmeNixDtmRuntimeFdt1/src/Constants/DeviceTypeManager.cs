/*
 * Markup fragments that are concatenated as strings, not built as XML, so they must be joined in
 * order to give a well-formed FDT 1.2 topology document.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Tags of the FDT 1.2 topology documents the frame answers a DTM's topology requests with.</summary>
    internal static class DeviceTypeManager
    {
        internal static class XmlElement
        {
            internal static class Topology
            {
                /// <summary>
                /// Opens the root FDT element with its default and fdt namespaces. There is no
                /// separate closing tag for it, because each final closing tag below also ends it
                /// with &lt;/FDT&gt;.
                /// </summary>
                internal const string OpeningTag = "<FDT xmlns=\"x-schema:FDTTopologySchema.xml\" xmlns:fdt=\"x-schema:FDTDataTypesSchema.xml\">";
            }

            internal static class Topologies
            {
                internal const string OpeningTag = "<Topology>";
                internal const string ClosingTag = "</Topology>";
            }

            internal static class NodeListItem
            {
                /// <summary>
                /// Left unclosed so attributes can follow. PredecessorTag, then a value in quotes
                /// (it has none of its own), then Attribute.ClosingTag complete the start tag.
                /// </summary>
                internal const string OpeningTag = "<NodeListItem";
                internal const string ClosingTag = "</NodeListItem>";

                internal static class Attribute
                {
                    internal const string PredecessorTag = " predecessor=";
                    internal const string ClosingTag = ">";
                }
            }

            internal static class BusMasterDevice
            {
                internal const string TagName = "BusMasterDevice";
                internal const string OpeningTag = "<BusMasterDevice>";
                /// <summary>
                /// This also closes the root, as Device.ClosingTag does, so only one of the two can
                /// end a document.
                /// </summary>
                internal const string ClosingTag = "</BusMasterDevice></FDT>";
            }

            internal static class Device
            {
                internal const string OpeningTag = "<Device>";
                internal const string ClosingTag = "</Device></FDT>";
            }
        }
    }
}
