/*
 * Common description of a schema: its namespace, its XML prefix and the schemas its documents
 * reference.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo
{
    internal abstract class SchemaInfoBase
    {
        public string Prefix { get; protected set; }
        public string Schema { get; protected set; }
        public abstract string[] GetReferencedSchemas();
    }
}
