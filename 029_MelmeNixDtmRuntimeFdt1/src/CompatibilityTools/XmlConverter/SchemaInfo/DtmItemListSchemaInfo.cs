using Fdt.Dtm;
using MelmeNix.IOHandler.IOHandler;
using MelmeNix.Runtime.ToolkitFunctions;
using MelmeNix.Runtime;


namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo
{
	/// <summary>
	/// serializer schema info of Dtmitemlist.xsd
	/// </summary>
	 internal class DtmItemListSchemaInfo: SchemaInfoBase
    {
        /// <summary>
        /// CTOR
        /// </summary>
        public DtmItemListSchemaInfo()
        {
			// Schema is this file's own namespace; Prefix names it in generated XML.
			Schema = "http://www.hartcomm.org/fdtbase/datatypes/fdt-dtm-item-list";
            Prefix = "MelmeNix_DtmItemList";
        }
        /// <summary>
        /// Gets a list of all referenced schemas in Dtmitemlist.xsd
        /// </summary>
        /// <returns>string array of all schemas</returns>
        public override string[] GetReferencedSchemas()
        {
            // The own namespace comes first, followed only by the datatypes namespace.
            return new string[]
            {
                Schema,
				"http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes"                      
            };
        }
    }
}
