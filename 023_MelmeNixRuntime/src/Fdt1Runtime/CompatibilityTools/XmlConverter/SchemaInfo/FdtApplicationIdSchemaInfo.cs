/*
 * Describes the application-id schema, namespace x-schema:FDTApplicationIdSchema.xml with prefix
 * appId, which references only the data-types schema besides itself.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo
{
    internal class FdtApplicationIdSchemaInfo : SchemaInfoBase
    {
        public FdtApplicationIdSchemaInfo()
        {
            Schema = "x-schema:FDTApplicationIdSchema.xml";
            Prefix = "appId";
        }

        public override string[] GetReferencedSchemas()
        {
            return new[] { Schema, "x-schema:FDTDataTypesSchema.xml" };
        }
    }
}
