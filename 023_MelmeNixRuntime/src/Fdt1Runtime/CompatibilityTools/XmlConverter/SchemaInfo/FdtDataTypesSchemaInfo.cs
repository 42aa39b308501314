/*
 * Describes the data-types schema with prefix fdt; it references no schema but its own, and its
 * namespace is the one that fdt-prefixed attribute names resolve to in the deserializer.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo
{
    internal class FdtDataTypesSchemaInfo : SchemaInfoBase
    {
        public FdtDataTypesSchemaInfo()
        {
            Schema = "x-schema:FDTDataTypesSchema.xml";
            Prefix = "fdt";
        }

        public override string[] GetReferencedSchemas()
        {
            return new[] { Schema };
        }
    }
}
