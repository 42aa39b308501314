/*
 * Turns a serialized reports fragment into the report tree of a ReportInfo. ParseFdtElement finds
 * the top-level reports element and passes it to ParseReportsElement. That method collects items
 * from the group, report, reportGroup and nested reports children into one list. Group and report
 * children become ExecutableReport leaves, while reportGroup and nested reports children become
 * ReportGroup nodes. Nested reports elements recurse through the ReportGroup overload of
 * ParseReportsElement, so the tree can nest to any depth. Groups that end up with no items are
 * left out of their parent's list.
 */
using Fdt;
using Fdt.Dtm.Reporting;
using Fdt.Dtm.UOD;
using MelmeNix.FdtRuntime.Common;
using MelmeNix.Runtime.Utilities.Fdt3;
using System;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;

namespace MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.Schemas
{
    internal class DtmReportsSchema : DeserializerSchemaBase<DtmFunctionsSchemaInfo>
    {
        public DtmReportsSchema() { }

        /// <summary>
        /// An instance that is not a ReportInfo is ignored without error.
        /// </summary>
        internal override void ParseFdtElement<TDataType>(string elementValue, TDataType instance)
        {
            ReportInfo reportInfo = instance as ReportInfo;

            if (reportInfo == null)
            {
                return;
            }

            // If GetElement yields null or an empty string, ParseReportsElement returns early and
            // AvailableReports is left unchanged.
            ParseReportsElement(GetElement(elementValue, DtmFunctionsSchemaInfo.ELEMENT_REPORTS), reportInfo);
        }

        #region fdtReport parse functions

        private static void ParseReportElement(string elementValue, FdtList<ReportItem> reports)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            // A report counts as public only when this attribute is present and non-zero; a
            // missing attribute or 0 both drop it. For example, isPublic="2" passes, because
            // Convert.ToBoolean treats any non-zero int as true.
            int? isPublic = GetAttribute<int>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_ISPUBLIC, false);

            if (!isPublic.HasValue || !Convert.ToBoolean(isPublic.Value))
            {
                return;
            }

            ExecutableReport availableReport = new ExecutableReport();

            availableReport.ContainsOnlineData = false;
            availableReport.Description = GetAttributeToClass<string>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_DESCRIPTION, true);
            availableReport.Label = GetAttributeToClass<string>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_LABEL, true);
            // The link target doubles as the report id, so ReportId is copied from
            // LinkedFunctionId once it has been read.
            availableReport.LinkedFunctionId = GetAttribute<int>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_LINKTO, true);
            availableReport.ReportId = availableReport.LinkedFunctionId.Value;

            reports.Add(availableReport);
        }

        private static void ParseReportsElement(string elementValue, ReportInfo reportInfo)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            // The four passes append in a fixed order. In the final list all group items come
            // first, then report items, then reportGroup nodes, then nested reports nodes,
            // whatever their order in the source.
            FdtList<ReportItem> elements = new FdtList<ReportItem>();

            ParseGroupElements(elementValue, elements);
            ParseReportElements(elementValue, elements);
            ParseReportGroupElements(elementValue, elements);
            ParseReportsElements(elementValue, elements);

            reportInfo.AvailableReports = Fdt3DatatypeHelper.GetValidList(elements);
        }

        /// <summary>
        /// This nested counterpart of the overload above fills a ReportGroup instead of a
        /// ReportInfo. It also takes the group's label and description from the reports element's
        /// own attributes. It is reached only from ParseReportsElements, which closes the
        /// recursion.
        /// </summary>
        private static void ParseReportsElement(string elementValue, ReportGroup reportGroup)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            FdtList<ReportItem> elements = new FdtList<ReportItem>();

            ParseGroupElements(elementValue, elements);
            ParseReportElements(elementValue, elements);
            ParseReportGroupElements(elementValue, elements);
            ParseReportsElements(elementValue, elements);

            reportGroup.ReportItems = Fdt3DatatypeHelper.GetValidList(elements);
            reportGroup.Label = GetAttributeToClass<string>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_LABEL, true);
            reportGroup.Description = GetAttributeToClass<string>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_DESCRIPTION, true);
        }

        private static void ParseReportElements(string elementValue, FdtList<ReportItem> elements)
        {
            string[] availableReportsElements = GetElements(elementValue, DtmFunctionsSchemaInfo.ELEMENT_REPORT);

            foreach (string element in availableReportsElements)
            {
                ParseReportElement(element, elements);
            }
        }

        private static void ParseGroupElement(string elementValue, FdtList<ReportItem> reports)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            // Unlike report elements, a group with no isPublic attribute counts as public; only an
            // explicit zero skips it.
            int? isPublic = GetAttribute<int>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_ISPUBLIC, false);

            if (isPublic.HasValue && !Convert.ToBoolean(isPublic.Value))
            {
                return;
            }

            ExecutableReport mergedReport = new ExecutableReport();

            // The application id is read from a child element of the group. The label is the enum
            // name of that id, and the report id again comes from the link target.
            mergedReport.ApplicationId = FdtApplicationIdSchema.GetFdtApplicationIdInParentElement(elementValue);
            mergedReport.ContainsOnlineData = false;
            mergedReport.Description = GetAttributeToClass<string>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_DESCRIPTION, true);
            mergedReport.LinkedFunctionId = GetAttribute<int>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_LINKTO, true);
            mergedReport.Label = mergedReport.ApplicationId.ToString();
            mergedReport.ReportId = mergedReport.LinkedFunctionId.Value;

            reports.Add(mergedReport);
        }

        private static void ParseGroupElements(string elementValue, FdtList<ReportItem> elements)
        {
            string[] availableReportsElements = GetElements(elementValue, DtmFunctionsSchemaInfo.ELEMENT_GROUP);

            foreach (string element in availableReportsElements)
            {
                ParseGroupElement(element, elements);
            }
        }

        private static void ParseReportGroupElement(string elementValue, ReportGroup group)
        {
            if (string.IsNullOrEmpty(elementValue))
            {
                return;
            }

            // A reportGroup gathers only report and nested reports children; group and reportGroup
            // children inside it are not read.
            FdtList<ReportItem> childReports = new FdtList<ReportItem>();

            ParseReportElements(elementValue, childReports);
            ParseReportsElements(elementValue, childReports);

            group.ReportItems = Fdt3DatatypeHelper.GetValidList(childReports);
            group.Description = GetAttributeToClass<string>(elementValue, DtmFunctionsSchemaInfo.ATTRIBUTE_DESCRIPTION, true);

            string apiName;

            // The group label comes from the name attribute, not from a label attribute.
            FdtDataTypesSchema.ParseNameAttribute(elementValue, out apiName, true);
            group.Label = apiName;
        }

        private static void ParseReportGroupElements(string elementValue, FdtList<ReportItem> elements)
        {
            string[] availableReportsElements = GetElements(elementValue, DtmFunctionsSchemaInfo.ELEMENT_REPORTGROUP);

            foreach (string element in availableReportsElements)
            {
                ReportGroup group = new ReportGroup();

                ParseReportGroupElement(element, group);

                // A group whose item list is null or empty is dropped, so a reportGroup with no
                // public reports never appears in the output.
                if (group.ReportItems != null && group.ReportItems.Count != 0)
                {
                    elements.Add(group);
                }
            }
        }

        private static void ParseReportsElements(string elementValue, FdtList<ReportItem> elements)
        {
            string[] availableReportsElements = GetElements(elementValue, DtmFunctionsSchemaInfo.ELEMENT_REPORTS);

            foreach (string element in availableReportsElements)
            {
                ReportGroup group = new ReportGroup();

                ParseReportsElement(element, group);

                // The same rule applies to nested reports elements: empty ones are discarded,
                // which also prunes recursion branches that produced nothing.
                if (group.ReportItems != null && group.ReportItems.Count != 0)
                {
                    elements.Add(group);
                }
            }
        }

        #endregion
    }
}
