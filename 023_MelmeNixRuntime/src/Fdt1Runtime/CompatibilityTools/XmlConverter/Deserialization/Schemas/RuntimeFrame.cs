/*
 * Builds the report list of a DTM from XML element strings and resolves application identifiers.
 * DtmReportsSchema takes the "Functions" child of the given element and fills
 * ReportInfo.AvailableReports: each Function and StandardFunction child becomes an
 * ExecutableReport, and each nested Functions or StandardFunctions child becomes a ReportGroup,
 * parsed recursively and kept only if it holds items. Standard functions take their label from the
 * application identifier that FdtApplicationIdSchema reads from an ApplicationId child.
 * FdtApplicationIdSchema also writes that identifier onto an ExecutableFunction by way of an
 * FDTApplicationIds wrapper.
 */
namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    using Fdt;
    using Fdt.Dtm.Functions;
    using Fdt.Dtm.Reporting;
    using MelmeNix.Runtime.ComponentImplementation.Utilities;
    using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo;
    using System;

    internal class DtmReportsSchema : DeserializerSchemaBase<DtmFunctionsSchemaInfo>
    {
        /// <summary>
        /// Any input that is not a ReportInfo is ignored without error, so nothing is filled in for
        /// it.
        /// </summary>
        internal override void ParseFdtElement<TDataType>(string element, TDataType input)
        {
            ReportInfo info = input as ReportInfo;
            if (info != null)
            {
                ParseFunctionsElement(GetElement(element, "Functions"), info);
            }
        }

        private static void ParseFunctionElement(string element, FdtList<ReportItem> reports)
        {
            if (!string.IsNullOrEmpty(element))
            {
                // An absent "printable" attribute leaves this null, and the function is then
                // skipped, which is the opposite of standard functions, where absence means
                // included.
                int? printable = GetAttribute<int>(element, "printable", false);
                // Convert.ToBoolean on an int is true for any nonzero value, so printable="2"
                // counts as printable and printable="0" does not.
                if (printable.HasValue && Convert.ToBoolean(printable.Value))
                {
                    int? linkedFunctionId;
                    ExecutableReport item = new ExecutableReport();
                    item.ContainsOnlineData = false;
                    item.Description = GetAttributeToClass<string>(element, "help", true);
                    item.Label = GetAttributeToClass<string>(element, "label", true);
                    item.LinkedFunctionId = GetAttribute<int>(element, "functionId", true);
                    ExecutableReport report = item;
                    linkedFunctionId = report.LinkedFunctionId;
                    // ReportId mirrors the linked function id, and Value throws
                    // InvalidOperationException if no functionId was read.
                    report.ReportId = linkedFunctionId.Value;
                    reports.Add(item);
                }
            }
        }

        private static void ParseFunctionsElement(string element, ReportInfo reportInfo)
        {
            if (!string.IsNullOrEmpty(element))
            {
                // Items are added in the order of the four calls below: standard functions,
                // functions, standard-function groups, then function groups, not in document
                // order.
                FdtList<ReportItem> reports = new FdtList<ReportItem>();
                ParseStandardFunction(element, reports);
                ParseFunction(element, reports);
                ParseStandardFunctions(element, reports);
                ParseFunctions(element, reports);
                reportInfo.AvailableReports = FdtDatatypeHelper.GetValidList<ReportItem>(reports);
            }
        }

        /// <summary>
        /// Overload for a nested Functions group: it collects the same four kinds of children as
        /// the top-level version and also takes the group's own label and help text.
        /// </summary>
        private static void ParseFunctionsElement(string element, ReportGroup reportGroup)
        {
            if (!string.IsNullOrEmpty(element))
            {
                FdtList<ReportItem> reports = new FdtList<ReportItem>();
                ParseStandardFunction(element, reports);
                ParseFunction(element, reports);
                ParseStandardFunctions(element, reports);
                ParseFunctions(element, reports);
                reportGroup.ReportItems = FdtDatatypeHelper.GetValidList<ReportItem>(reports);
                reportGroup.Label = GetAttributeToClass<string>(element, "label", true);
                reportGroup.Description = GetAttributeToClass<string>(element, "help", true);
            }
        }

        private static void ParseStandardFunctionElement(string element, FdtList<ReportItem> reports)
        {
            if (!string.IsNullOrEmpty(element))
            {
                int? printable = GetAttribute<int>(element, "printableStandardFunction", false);
                // Unlike plain functions, a standard function is kept when
                // "printableStandardFunction" is missing and dropped only when it is present and
                // zero.
                if (!printable.HasValue || Convert.ToBoolean(printable.Value))
                {
                    int? linkedFunctionId;
                    ExecutableReport item = new ExecutableReport();
                    item.ApplicationId = FdtApplicationIdSchema.GetFdtApplicationIdInParentElement(element);
                    item.ContainsOnlineData = false;
                    item.Description = GetAttributeToClass<string>(element, "help", true);
                    item.LinkedFunctionId = GetAttribute<int>(element, "functionId", true);
                    ExecutableReport report = item;
                    ApplicationId? applicationId = report.ApplicationId;
                    // The label is the enum name of the application id, and Nullable.ToString
                    // gives an empty string when no ApplicationId child was found.
                    report.Label = applicationId.ToString();
                    linkedFunctionId = report.LinkedFunctionId;
                    report.ReportId = linkedFunctionId.Value;
                    reports.Add(item);
                }
            }
        }

        /// <summary>
        /// A StandardFunctions group only gathers Function and Functions children, so
        /// StandardFunction entries nested directly inside it are not read.
        /// </summary>
        private static void ParseStandardFunctionsElement(string element, ReportGroup reportGroup)
        {
            if (!string.IsNullOrEmpty(element))
            {
                FdtList<ReportItem> reports = new FdtList<ReportItem>();
                ParseFunction(element, reports);
                ParseFunctions(element, reports);
                reportGroup.ReportItems = FdtDatatypeHelper.GetValidList<ReportItem>(reports);
                reportGroup.Description = GetAttributeToClass<string>(element, "help", true);
                string label = null;
                // The group label comes from the element's name attribute rather than a "label"
                // attribute.
                FdtDataTypesSchema.ParseNameAttribute(element, out label, true);
                reportGroup.Label = label;
            }
        }

        private static void ParseStandardFunction(string element, FdtList<ReportItem> reports)
        {
            foreach (string str in GetElements(element, "StandardFunction"))
            {
                ParseStandardFunctionElement(str, reports);
            }
        }

        private static void ParseFunction(string element, FdtList<ReportItem> reports)
        {
            foreach (string str in GetElements(element, "Function"))
            {
                ParseFunctionElement(str, reports);
            }
        }

        private static void ParseStandardFunctions(string element, FdtList<ReportItem> reports)
        {
            foreach (string str in GetElements(element, "StandardFunctions"))
            {
                ReportGroup reportGroup = new ReportGroup();
                ParseStandardFunctionsElement(str, reportGroup);
                // Groups that end up with no items are dropped, so an empty or all-unprintable
                // group never shows up in the list.
                if ((reportGroup.ReportItems != null) && (reportGroup.ReportItems.Count != 0))
                {
                    reports.Add(reportGroup);
                }
            }
        }

        private static void ParseFunctions(string element, FdtList<ReportItem> reports)
        {
            foreach (string str in GetElements(element, "Functions"))
            {
                ReportGroup reportGroup = new ReportGroup();
                // This recursion runs through ParseFunctionsElement and back into ParseFunctions,
                // so its depth follows how deeply Functions elements are nested in the XML.
                ParseFunctionsElement(str, reportGroup);
                if ((reportGroup.ReportItems != null) && (reportGroup.ReportItems.Count != 0))
                {
                    reports.Add(reportGroup);
                }
            }
        }
    }
}

namespace MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    using Fdt;
    using Fdt.Dtm.Functions;
    using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo;
    using System;

    internal class FdtApplicationIdSchema : DeserializerSchemaBase<FdtApplicationIdSchemaInfo>
    {
        internal static ApplicationId? ParseFdtApplicationIdElement(string element)
        {
            if (string.IsNullOrEmpty(element))
            {
                return null;
            }
            // The attribute value must carry a three-character prefix before the enum name, which
            // the Substring(3) below removes.
            string attributeToClass = GetAttributeToClass<string>(element, "applicationId", true);
            // The legacy name is mapped before leading spaces are stripped, so " fdtManagement"
            // with a leading space is not renamed.
            if (attributeToClass.Equals("fdtManagement"))
            {
                attributeToClass = "fdtNetworkManagement";
            }
            while (attributeToClass.StartsWith(" "))
            {
                attributeToClass = attributeToClass.Substring(1);
            }
            // For example "fdtNetworkManagement" becomes "NetworkManagement" and is parsed
            // case-sensitively; a name with no matching ApplicationId member makes Enum.Parse
            // throw ArgumentException.
            return new ApplicationId?((ApplicationId) Enum.Parse(typeof(ApplicationId), attributeToClass.Substring(3)));
        }

        /// <summary>
        /// An empty element leaves the function's existing ApplicationId untouched instead of
        /// clearing it.
        /// </summary>
        internal static void ParseFdtApplicationIdElement(string element, ExecutableFunction function)
        {
            if (!string.IsNullOrEmpty(element))
            {
                function.ApplicationId = ParseFdtApplicationIdElement(element);
            }
        }

        /// <summary>
        /// Looks for an ApplicationId child of the given element and returns null when the parent
        /// is empty.
        /// </summary>
        internal static ApplicationId? GetFdtApplicationIdInParentElement(string element)
        {
            if (string.IsNullOrEmpty(element))
            {
                return null;
            }
            return ParseFdtApplicationIdElement(GetElement(element, "ApplicationId"));
        }

        internal void ParseFdtApplicationIdsElement(string element, ExecutableFunction function)
        {
            if (!string.IsNullOrEmpty(element))
            {
                ParseFdtApplicationIdElement(GetElement(element, "ApplicationId"), function);
            }
        }

        /// <summary>
        /// Unlike DtmReportsSchema, a wrong input type here throws ArgumentException. The value is
        /// read from FDTApplicationIds, then its ApplicationId child, then that child's
        /// applicationId attribute.
        /// </summary>
        internal override void ParseFdtElement<TDataType>(string element, TDataType input)
        {
            ExecutableFunction function = input as ExecutableFunction;
            if (function == null)
            {
                throw new ArgumentException("input");
            }
            this.ParseFdtApplicationIdsElement(GetElement(element, "FDTApplicationIds"), function);
        }
    }
}
