using Fdt.Dtm;
using MelmeNix.IOHandler.IOHandler;
using MelmeNix.Runtime;
using MelmeNix.Runtime.ToolkitFunctions;


namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo
{
	/// <summary>
	/// serializer schema info of fdt-datatypes.xsd
	/// </summary>
	 internal class FdtDataTypesSchemaInfo: SchemaInfoBase
    {
        /// <summary>
        /// CTOR
        /// </summary>
        public FdtDataTypesSchemaInfo()
        {
			// This is the base datatypes namespace that the other schema infos reference.
			Schema = "http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes";
            Prefix = "MelmeNix_DataTypes";
        }

        /// <summary>
        /// Gets a list of all referenced schemas in fdt-datatypes.xsd
        /// </summary>
        /// <returns>string array of all schemas</returns>
        public override string[] GetReferencedSchemas()
        {
            // It references no schema other than itself.
            return new string[]
            {
                Schema,
            };
        }
    }
}
