/*
 * Builds the FunctionInfo object model from a DTM functions XML element. ParseFdtElement reads
 * defaultFunctionId and hands the Functions child to ParseFunctionsElement, which collects
 * standard-function groups, standard functions, functions, documents and nested Functions groups
 * into one list. Group elements recurse through the same parsers, so nesting in the XML becomes
 * nesting of FunctionGroup objects. Elements travel as XML strings and are re-parsed at each level
 * by the base helpers. A Status child sets Enabled and Hidden, and a Status with separator="1"
 * drops a function or leaves a group empty.
 */
using System;
using MelmeNix.Runtime.Utilities.Fdt3;
using Fdt;
using Fdt.Dtm;
using Fdt.Dtm.Functions;
using ApplicationId = Fdt.Dtm.Functions.ApplicationId;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    /// <summary>
    /// Parses with DtmChannelFunctionsSchemaInfo as the type argument, so child elements are looked
    /// up in that schema info's namespace; otherwise the logic is that of DtmFunctionsSchemaBase.
    /// </summary>
    internal class DtmChannelFunctionsSchema : DtmFunctionsSchemaBase<DtmChannelFunctionsSchemaInfo>
    {
        public DtmChannelFunctionsSchema()
        { }
    }

    /// <summary>
    /// Same parsing, bound to DtmFunctionsSchemaInfo and its namespace.
    /// </summary>
    internal class DtmFunctionsSchema : DtmFunctionsSchemaBase<DtmFunctionsSchemaInfo>
    {
        public DtmFunctionsSchema()
        { }
    }

    internal abstract class DtmFunctionsSchemaBase<TSchemaInfo> : DeserializerSchemaBase<TSchemaInfo>
        where TSchemaInfo : SchemaInfoBase, new()
    {
        /// <summary>
        /// Does nothing unless input is a FunctionInfo and the element is non-empty.
        /// defaultFunctionId is written only when present, so an existing value survives a missing
        /// attribute, and a missing Functions child leaves FunctionItems untouched.
        /// </summary>
        internal override void ParseFdtElement<TDataType>(string element, TDataType input)
        {
            FunctionInfo functionInfo = input as FunctionInfo;
            if (functionInfo == null)
            {
                return;
            }

            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            int? defaultFunctionId = GetAttribute<int>(element, "defaultFunctionId", false);
            if (defaultFunctionId.HasValue)
            {
                functionInfo.DefaultFunctionId = defaultFunctionId;
            }

            ParseFunctionsElement(GetElement(element, "Functions"), functionInfo);
        }

        /// <summary>
        /// Sets functionId to int.MinValue when the element is null or empty. Otherwise it takes
        /// the GetAttribute result, which is null when the attribute is absent and not required.
        /// </summary>
        internal void ParseFunctionIdAttribute(string element, out int? functionId, bool required)
        {
            functionId = int.MinValue;
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            functionId = GetAttribute<int>(element, "{" + SchemaInfo.Schema + "}" + "functionId", required);
        }

        /// <summary>
        /// Builds a document entry. Label and help are required attributes, and the fallback to
        /// path only applies when label is present but empty. Help becomes both Descriptor and
        /// Document.Help, and the Document is classed as Other. Returns null when the path cannot
        /// become an absolute URI, so one bad document is skipped instead of failing the whole
        /// parse.
        /// </summary>
        private static DocumentFunction ParseDocumentElement(string element)
        {
            if (string.IsNullOrEmpty(element))
            {
                return null;
            }

            FunctionItem documentItem = new DocumentFunction
            {
                Label = GetAttributeToClass<string>(element, "label", true),
                Descriptor = GetAttributeToClass<string>(element, "help", true)
            };

            var documentFunction = (DocumentFunction)documentItem;

            // for FDT1.2 description files the label attribute is still missing
            if (string.IsNullOrEmpty(documentFunction.Label))
            {
                documentFunction.Label = GetAttributeToClass<string>(element, "path", true);
            }

            documentFunction.Document = new Document
            {
                Classification = Document.DocumentClassification.Other,
                Help = documentFunction.Descriptor,
                Label = documentFunction.Label
            };

            string documentPath = GetAttributeToClass<string>(element, "path", true);
            // Any exception from MakeWellFormedUri or the Uri constructor, for example a path that
            // is still relative afterwards, drops this document.
            try
            {
                documentFunction.Document.PathOrUrl = new Uri(Fdt3DatatypeHelper.MakeWellFormedUri(documentPath), UriKind.Absolute);
            }
            catch
            {
                return null;
            }

            // Status is not read for documents, so each returned document is enabled and Hidden
            // keeps the object's default.
            documentItem.Enabled = true;
            return documentFunction;
        }

        /// <summary>
        /// Without a Status element the item is enabled and visible. With one, enabled and hidden
        /// are required integers mapped by Convert.ToBoolean, so any non-zero value counts as true:
        /// enabled="2" hidden="0" gives Enabled true and Hidden false. A missing attribute throws
        /// Fdt12DeserializerException.
        /// </summary>
        private static void ParseStatusElement(string statusElement, FunctionItem function)
        {
            if (string.IsNullOrEmpty(statusElement))
            {
                function.Enabled = true;
                function.Hidden = false;
                return;
            }

            int enabled = GetAttribute<int>(statusElement, "enabled", true).Value;
            int hidden = GetAttribute<int>(statusElement, "hidden", true).Value;

            function.Enabled = Convert.ToBoolean(enabled);
            function.Hidden = Convert.ToBoolean(hidden);
        }

        /// <summary>
        /// Only separator="1" marks a separator, so 0 or 2 do not. When a Status element exists the
        /// attribute is required, so its absence throws instead of returning false.
        /// </summary>
        private static bool IsStatusElementSeparatorActivated(string statusElement)
        {
            if (string.IsNullOrEmpty(statusElement))
            {
                return false;
            }

            return GetAttribute<int>(statusElement, "separator", true).Value == 1;
        }

        /// <summary>
        /// Returns null for empty input or a separator. A non-zero hasGUI picks UiFunction; an
        /// absent or zero value picks CommandFunction. The label lookups are required, so the
        /// fallback from label to fdt:name to the functionId text only applies when an attribute is
        /// present but empty. Example: label="" fdt:name="Calibrate" functionId="7" help="" with no
        /// Status gives a CommandFunction labelled Calibrate, with id 7, enabled and visible.
        /// </summary>
        private static ExecutableFunction ParseFunctionElement(string element)
        {
            if (string.IsNullOrEmpty(element))
            {
                return null;
            }

            string statusElement = GetElement(element, "Status");
            if (IsStatusElementSeparatorActivated(statusElement))
            {
                return null;
            }

            ExecutableFunction executableFunction;

            int? hasGui = GetAttribute<int>(element, "hasGUI", false);
            if (hasGui.HasValue && Convert.ToBoolean(hasGui.Value))
            {
                executableFunction = new UiFunction();
            }
            else
            {
                executableFunction = new CommandFunction();
            }
            executableFunction.Label = GetAttributeToClass<string>(element, "label", true);

            // for FDT1.2 description files the label attribute is still missing
            if (string.IsNullOrEmpty(executableFunction.Label))
            {
                executableFunction.Label = GetAttributeToClass<string>(element, "fdt:name", true);
            }

            // for FDT1.2 description files the label attribute is still missing
            if (string.IsNullOrEmpty(executableFunction.Label))
            {
                executableFunction.Label = GetAttributeToClass<string>(element, "functionId", true);
            }
            executableFunction.Descriptor = GetAttributeToClass<string>(element, "help", true);
            // A missing functionId throws and aborts the whole parse, unlike a bad document path,
            // which only drops that item.
            executableFunction.FunctionId = GetAttribute<int>(element, "functionId", true).Value;
            executableFunction.ApplicationId = FdtApplicationIdSchema.GetFdtApplicationIdInParentElement(element);
            ParseStatusElement(statusElement, executableFunction);
            return executableFunction;
        }

        /// <summary>
        /// Standard functions are always UiFunction with an empty Label. Help and functionId are
        /// required, and a separator Status returns null.
        /// </summary>
        private static UiFunction ParseStandardFunctionElement(string element)
        {
            if (string.IsNullOrEmpty(element))
            {
                return null;
            }

            string statusElement = GetElement(element, "Status");
            if (IsStatusElementSeparatorActivated(statusElement))
            {
                return null;
            }

            UiFunction function = new UiFunction
            {
                Descriptor = GetAttributeToClass<string>(element, "help", true),
                FunctionId = GetAttribute<int>(element, "functionId", true).Value
            };
            ParseStatusElement(statusElement, function);
            function.ApplicationId = FdtApplicationIdSchema.GetFdtApplicationIdInParentElement(element);
            function.Label = string.Empty;
            return function;
        }

        /// <summary>
        /// At the top level, items are added in the order StandardFunctions groups,
        /// StandardFunction, Function, Document, nested Functions, whatever their order in the XML.
        /// Null items are skipped, but every group is added even if its own parse stopped early.
        /// The filtered list replaces FunctionItems, and this element's own label, help and Status
        /// are not read.
        /// </summary>
        private void ParseFunctionsElement(string element, FunctionInfo functionInfo)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            FdtList<FunctionItem> functionItemList = new FdtList<FunctionItem>();

            string[] stdFunctionsElements = GetElements(element, "StandardFunctions");
            foreach (string stdFunctionsElement in stdFunctionsElements)
            {
                FunctionGroup functionGroup = new FunctionGroup();
                ParseStandardFunctionsElement(stdFunctionsElement, functionGroup);
                functionItemList.Add(functionGroup);
            }

            string[] stdFunctionElements = GetElements(element, "StandardFunction");
            foreach (string stdFunctionElement in stdFunctionElements)
            {
                UiFunction function = ParseStandardFunctionElement(stdFunctionElement);
                if (function != null)
                {
                    functionItemList.Add(function);
                }
            }

            string[] functionElements = GetElements(element, "Function");
            foreach (string functionElement in functionElements)
            {
                ExecutableFunction executableFunction = ParseFunctionElement(functionElement);
                if (executableFunction != null)
                {
                    functionItemList.Add(executableFunction);
                }
            }

            string[] documentElements = GetElements(element, "Document");
            foreach (string documentElement in documentElements)
            {
                DocumentFunction documentFunction = ParseDocumentElement(documentElement);
                if (documentFunction != null)
                {
                    functionItemList.Add(documentFunction);
                }
            }

            string[] functionsElements = GetElements(element, "Functions");
            foreach (string functionsElement in functionsElements)
            {
                FunctionGroup functions = new FunctionGroup();
                ParseFunctionsElement(functionsElement, functions);
                functionItemList.Add(functions);
            }

            functionInfo.FunctionItems = Fdt3DatatypeHelper.GetValidList<FunctionItem>(functionItemList);
        }

        /// <summary>
        /// At group level the child order is Function, Document, StandardFunction, Functions,
        /// StandardFunctions, which differs from the top level. On a separator Status the method
        /// returns before setting anything, so the caller still adds a default, empty group. The
        /// label falls back to fdt:name only when label is present but empty, since both lookups
        /// are required.
        /// </summary>
        private void ParseFunctionsElement(string element, FunctionGroup functionGroup)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            string statusElementAttribute = GetElement(element, "Status");
            if (IsStatusElementSeparatorActivated(statusElementAttribute))
            {
                return;
            }

            FdtList<FunctionItem> functionItemList = new FdtList<FunctionItem>();

            string[] functionElements = GetElements(element, "Function");
            foreach (string function in functionElements)
            {
                ExecutableFunction executableFunction = ParseFunctionElement(function);
                if (executableFunction != null)
                {
                    functionItemList.Add(executableFunction);
                }
            }

            string[] documentElements = GetElements(element, "Document");
            foreach (string documentElement in documentElements)
            {
                DocumentFunction documentFunction = ParseDocumentElement(documentElement);
                if (documentFunction != null)
                {
                    functionItemList.Add(documentFunction);
                }
            }

            string[] stdFunctionElements = GetElements(element, "StandardFunction");
            foreach (string stdFunction in stdFunctionElements)
            {
                UiFunction function = ParseStandardFunctionElement(stdFunction);
                if (function != null)
                {
                    functionItemList.Add(function);
                }
            }

            string[] functionsElements = GetElements(element, "Functions");
            foreach (string functionsElement in functionsElements)
            {
                FunctionGroup @group = new FunctionGroup();
                ParseFunctionsElement(functionsElement, @group);
                functionItemList.Add(@group);
            }

            string[] stdFunctionsElements = GetElements(element, "StandardFunctions");
            foreach (string stdFunctionsElement in stdFunctionsElements)
            {
                FunctionGroup functions = new FunctionGroup();
                ParseStandardFunctionsElement(stdFunctionsElement, functions);
                functionItemList.Add(functions);
            }

            functionGroup.FunctionItems = Fdt3DatatypeHelper.GetValidList<FunctionItem>(functionItemList);
            functionGroup.Label = GetAttributeToClass<string>(element, "label", true);
            // for FDT1.2 description files the label attribute is still missing
            if (string.IsNullOrEmpty(functionGroup.Label))
            {
                functionGroup.Label = GetAttributeToClass<string>(element, "fdt:name", true);
            }
            functionGroup.Descriptor = GetAttributeToClass<string>(element, "help", true);
            ParseStatusElement(statusElementAttribute, functionGroup);
        }

        /// <summary>
        /// Standard function groups take only Function and nested Functions children, carry the
        /// element's application id and always get an empty Label.
        /// </summary>
        private void ParseStandardFunctionsElement(string element, FunctionGroup functionGroup)
        {
            if (string.IsNullOrEmpty(element))
            {
                return;
            }

            string statusElementAttribute = GetElement(element, "Status");
            if (IsStatusElementSeparatorActivated(statusElementAttribute))
            {
                return;
            }

            FdtList<FunctionItem> functionItemList = new FdtList<FunctionItem>();

            string[] functionElements = GetElements(element, "Function");
            foreach (string function in functionElements)
            {
                ExecutableFunction executableFunction = ParseFunctionElement(function);
                if (executableFunction != null)
                {
                    functionItemList.Add(executableFunction);
                }
            }

            string[] functionsElements = GetElements(element, "Functions");
            foreach (string functionsElement in functionsElements)
            {
                FunctionGroup @group = new FunctionGroup();
                ParseFunctionsElement(functionsElement, @group);
                functionItemList.Add(@group);
            }
            
            functionGroup.FunctionItems = Fdt3DatatypeHelper.GetValidList<FunctionItem>(functionItemList);
            ApplicationId? functionGroupApplicationId = FdtApplicationIdSchema.GetFdtApplicationIdInParentElement(element);
            functionGroup.ApplicationId = functionGroupApplicationId;
            functionGroup.Descriptor = GetAttributeToClass<string>(element, "help", true);
            // standard functions do not have a label attribute
            functionGroup.Label = string.Empty;
            ParseStatusElement(statusElementAttribute, functionGroup);
        }
    }
}
