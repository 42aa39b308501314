using Fdt.Dtm;
using MelmeNix.IOHandler.IOHandler;
using MelmeNix.Runtime;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo
{
	/// <summary>
	/// serializer schema info of DtmFunctions.xsd
	/// </summary>
	 internal class DtmFunctionsSchemaInfo: SchemaInfoBase
    {
        // element and attribute names of the functions document that the reports are read from
        internal const string ELEMENT_REPORTS = "Functions";
        internal const string ELEMENT_REPORT = "Function";
        internal const string ELEMENT_GROUP = "StandardFunction";
        internal const string ELEMENT_REPORTGROUP = "StandardFunctions";
        internal const string ATTRIBUTE_ISPUBLIC = "printable";
        internal const string ATTRIBUTE_DESCRIPTION = "help";
        internal const string ATTRIBUTE_LABEL = "label";
        internal const string ATTRIBUTE_LINKTO = "functionId";

        /// <summary>
        /// CTOR
        /// </summary>
        public DtmFunctionsSchemaInfo()
        {
			// Schema is this file's own namespace; Prefix names it in generated XML.
			Schema = "http://www.hartcomm.org/fdtbase/datatypes/fdt-dtm-functions";
            Prefix = "MelmeNix_DtmFunctions";
        }
        /// <summary>
        /// Gets a list of all referenced schemas in DtmFunctions.xsd
        /// </summary>
        /// <returns>string array of all schemas</returns>
        public override string[] GetReferencedSchemas()
        {
            // The own namespace comes first, followed by the datatypes and application-id
            // namespaces it depends on.
            return new string[]
            {
                Schema,
				"http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes",
				"http://www.hartcomm.org/fdtbase/datatypes/Fdt-FdtApplicationId"
                           
            };
        }
    }
}
