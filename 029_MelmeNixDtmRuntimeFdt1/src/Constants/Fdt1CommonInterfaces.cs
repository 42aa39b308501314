/*
 * Each prefix constant pairs with the namespace on the line after it. commDtm and productDtm share
 * the DTMParameterSchema namespace, while gsdDtm uses the Profibus parameter schema.
 */
namespace MelmeNix.DtmRuntime.Fdt1
{
    /// <summary>Names of the FDT 1.2 container interface calls, data changed events and the parameter document's changed flag.</summary>
    internal static class Fdt1CommonInterfaces
    {
        /// <summary>
        /// The two event ids tell a change of the DTM's own parameters apart from a change in a
        /// child DTM's parameters.
        /// </summary>
        internal const string EventIdChangedParameter = "DtmParameter";
        internal const string EventIdChangedChildParameter = "ChildDtmParameter";
        internal const string NamespacePrefixCommDtm = "commDtm";
        internal const string DefinitionXmlSchemaNamespaceForCommDtmDocument = "x-schema:DTMParameterSchema.xml";
        internal const string NamespacePrefixGsddtm = "gsdDtm";
        internal const string DefinitionXmlSchemaNamespaceForGsdDtmDocument = "x-schema:FDTProfibusDTMParameterSchema.xml";
        internal const string NamespacePrefixProductDtm = "productDtm";
        internal const string DefinitionXmlSchemaNamespaceForProductDtmDocument = "x-schema:DTMParameterSchema.xml";
        /// <summary>
        /// Together with AttributeValueTrue, this names the flag on a parameter document and the
        /// value that marks it as changed.
        /// </summary>
        internal const string AttributeNameDtmChanged = "dtmChanged";
        internal const string AttributeValueTrue = "true";

        /// <summary>Names of the IFdtContainer functions, for the log.</summary>
        internal static class FunctionNames
        {
            /// <summary>
            /// These names are logged text only, so renaming them changes the log output and not
            /// which function is called.
            /// </summary>
            internal const string OnParameterChanged = "OnParameterChanged";
            internal const string LockDataSet = "LockDataSet";
            internal const string UnlockDataSet = "UnlockDataSet";
            internal const string SaveRequest = "SaveRequest";
        }
    }
}
