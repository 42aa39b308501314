namespace MelmeNix.Runtime.Xml
{
    /// <summary>
    /// Element names of the DTM function wrapper document (the FDT transform of an FDT 1.x DTM's functions) that
    /// <see cref="DTMFunctionXml"/> reads. The names carry the framework prefix, as the parser matches qualified names.
    /// </summary>
    internal static class DocumentSchema
    {
        internal const string NodeStandardFunction = "fm:fdtNodeStandardFunction";
        internal const string NodeDocuments = "fm:fdtNodeDocuments";
        internal const string TransformSeparator = "fm:fdtNodeSeparator";
        internal const string AllDTMXPath = ".//fm:fdtAllDtm";
        internal const string DTMInstanceXPath = ".//fm:fdtDtmInstance";
        internal const string IdRef = "idref";
    }

    /// <summary>Names of the function nodes and namespaces of the DTM function wrapper document.</summary>
    internal static class RootFunction
    {
        internal static class Names
        {
            internal const string NodeFrameworkPrefix = "fm";
            internal const string TransformNodeNs = "x-schema:FDTFunctionTransformSchema.xml";
            internal const string TransformNodeNsUriOld = "x-schema:FDTFunctionTransformSchema_1_0.xml";
            internal const string NodeFunction = "fm:fdtNodeFunction";
            internal const string NodeFunctions = "fm:fdtNodeFunctions";
            internal const string NodeStandardFunctions = "fm:fdtNodeStandardFunctions";
            internal const string NodeFrameworkApplication = "fdtApplication";
            internal const string NodeFrameworkFdtApplicationId = "FdtApplicationId";
        }
    }

    /// <summary>Prefixes and namespaces of the root of the DTM function wrapper document.</summary>
    internal static class DocumentRootElement
    {
        internal static class Names
        {
            internal const string RootFunctionsNodePrefix = "fun";
            internal const string RootFunctionsNsUri = "x-schema:DTMFunctionsSchema.xml";
            internal const string XmlnsNamespacePrefix = "fdt";
            internal const string XmlNamespacePrefixUri = "x-schema:FDTDataTypesSchema.xml";
        }
    }

    /// <summary>Attribute names of the function and document nodes of the DTM function wrapper document.</summary>
    internal static class DtmFunctionsDocument
    {
        internal static class DocumentsSchema
        {
            internal const string IdStr = "id";
        }

        internal static class RootFunctionsSchema
        {
            internal const string DescriptionStr = "descriptor";
            internal const string FrameworkSchemaUri = RootFunction.Names.TransformNodeNs;
        }
    }

    /// <summary>The document node names of the DTM function wrapper document, as the document parsers use them.</summary>
    internal static class FdtDocument
    {
        internal static class Documents
        {
            internal static class DocumentSchema
            {
                internal const string AllDTMXPath = global::MelmeNix.Runtime.Xml.DocumentSchema.AllDTMXPath;
                internal const string DTMInstanceXPath = global::MelmeNix.Runtime.Xml.DocumentSchema.DTMInstanceXPath;
                internal const string IdRef = global::MelmeNix.Runtime.Xml.DocumentSchema.IdRef;
            }
        }
    }
}
