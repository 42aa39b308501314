namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo
{
    /// <summary>
    /// Serializer schema info of FdtApplicationId.xsd
    /// </summary>
    internal class FdtApplicationIdSchemaInfo : SchemaInfoBase
    {
        internal const string ELEMENT_FDTAPPLICATIONTYPES = "FDTApplicationIds";
        internal const string ELEMENT_FDTAPPLICATIONTYPE = "ApplicationId";
        internal const string ATTRIBUTE_FDTAPPLICATIONTYPE = "applicationId";

        /// <summary>
        /// CTOR
        /// </summary>
        public FdtApplicationIdSchemaInfo()
        {
            // Schema is this file's own namespace; Prefix names it in generated XML.
            Schema = "http://www.hartcomm.org/fdtbase/datatypes/Fdt-FdtApplicationId";
            Prefix = "MelmeNix_FDTApplicationInformation";
        }

        /// <summary>
        /// Gets a list of all referenced schemas in FdtApplicationId.xsd
        /// </summary>
        /// <returns>string array of all schemas</returns>
        public override string[] GetReferencedSchemas()
        {
            // The own namespace comes first, followed by the datatypes namespace it depends on.
            return new string[]
                       {
                           Schema,
                           "http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes"
                       };
        }
    }
}
