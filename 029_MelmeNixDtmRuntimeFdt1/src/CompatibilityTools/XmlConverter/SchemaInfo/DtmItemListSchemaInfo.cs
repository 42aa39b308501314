/*
 * Holds the names used for the DTM item list namespace: element and attribute names, and the data
 * type keywords as constants. The constructor fixes the Schema namespace and the Prefix.
 * GetReferencedSchemas lists that namespace followed by the fdt-datatypes namespace.
 */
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
        // elements and attributes of the DTM item list (FDT 1.2 DTMItemListSchema); the data type names in upper case
        internal const string ELMT_DATA_ITEMS = "DtmItemInfoList";
        /// <summary>
        /// One item entry inside the list element; DtmItemInfoGroup groups entries and
        /// SemanticInformation carries the semantic data of an item.
        /// </summary>
        internal const string ELMT_DATA = "DtmItemInfo";
        internal const string ELMT_GROUP = "DtmItemInfoGroup";
        internal const string ELMT_INFO = "SemanticInformation";
        /// <summary>
        /// Names starting with fdt: carry that prefix in the constant itself, while label,
        /// descriptor, applicationDomain and semanticId have none.
        /// </summary>
        internal const string ATTR_ID = "fdt:id";
        internal const string ATTR_NAME = "fdt:name";
        internal const string ATTR_DESCRIPTION = "label";
        internal const string ATTR_DESCRIPTOR = "descriptor";
        internal const string ATTR_READ_ACCESS = "fdt:readAccess";
        internal const string ATTR_WRITE_ACCESS = "fdt:writeAccess";
        internal const string ATTR_DATATYPE = "fdt:dataType";
        internal const string ATTR_REFERENCEID = "applicationDomain";
        internal const string ATTR_SEMANTIC = "semanticId";
        /// <summary>
        /// Distinct spellings such as INT, INTEGER and INT32 are separate constants, so each has to
        /// be handled where the data type is matched.
        /// </summary>
        internal const string TYPE_BIT = "BIT";
        internal const string TYPE_BITEARRAY = "BITENUMERATOR";
        internal const string TYPE_FLTEARRAY = "FLOATARRAY";
        internal const string TYPE_FLOAT = "FLOAT";
        internal const string TYPE_INT = "INT";
        internal const string TYPE_INTEGER = "INTEGER";
        internal const string TYPE_INTEGER32 = "INT32";
        internal const string TYPE_STRING = "STRING";
        internal const string TYPE_UINT = "UINT";
        internal const string TYPE_ENUM = "ENUMERATOR";
        internal const string TYPE_TIME = "TIME";
        internal const string TYPE_TIMEVALUE = "TIMEVALUE";
        internal const string TYPE_SIGNATURE = "SIGNATURE";

        /// <summary>
        /// CTOR
        /// </summary>
        public DtmItemListSchemaInfo()
        {
			// Schema and Prefix have protected setters on the base class, so only constructors
			// like this one fix them.
			Schema = "http://www.hartcomm.org/fdtbase/datatypes/fdt-dtm-item-list";
            Prefix = "MelmeNix_DtmItemList";
        }
        /// <summary>
        /// Gets a list of all referenced schemas in Dtmitemlist.xsd
        /// </summary>
        /// <returns>string array of all schemas</returns>
        public override string[] GetReferencedSchemas()
        {
            // The own namespace comes first, followed by the shared data-types namespace that the
            // item list builds on.
            return new string[]
            {
                Schema,
				"http://www.hartcomm.org/fdtbase/datatypes/fdt-datatypes"                      
            };
        }
    }
}
