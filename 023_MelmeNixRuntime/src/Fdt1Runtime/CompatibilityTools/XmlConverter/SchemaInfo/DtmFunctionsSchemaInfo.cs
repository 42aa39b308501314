/*
 * Describes the DTM functions schema: namespace x-schema:DTMFunctionsSchema.xml with prefix func,
 * referencing the data-type and application-id schemas after itself.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo
{
    internal class DtmFunctionsSchemaInfo : SchemaInfoBase
    {
        public override string[] GetReferencedSchemas()
        {
            return new[] { Schema, "x-schema:FDTDataTypesSchema.xml", "x-schema:FDTApplicationIdSchema.xml" };
        }

        public DtmFunctionsSchemaInfo()
        {
            Schema = "x-schema:DTMFunctionsSchema.xml";
            Prefix = "func";
        }
    }
}
