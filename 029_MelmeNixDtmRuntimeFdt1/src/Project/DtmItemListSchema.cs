/*
 * Turns an XML item list into entries of a DataInfo's DeviceDataItems. ParseFdtElement checks that
 * the target is a DataInfo and hands the data-items element to ParseDeviceDataItems. That method
 * first adds every data element and then every group element, so plain items always come before
 * groups in the output list. ParseData maps one element's attributes to a data item with a
 * datatype, semantic infos and an optional descriptor. The two ParseDataGroup overloads recurse
 * through nested groups, collecting each group's children in its own list before wrapping them in
 * a DataGroup.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Fdt;
using Fdt.Datatypes;
using Fdt.Dtm.DataAccess;
using MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.SchemaInfo;
using MelmeNix.Runtime.Utilities.Fdt3;

namespace MelmeNix.DtmRuntime.Fdt1.Project
{
    partial class DtmItemListSchema : MelmeNix.DtmRuntime.Fdt1.CompatibilityTools.XmlConverter.Deserialization.DeserializerSchemaBase<DtmItemListSchemaInfo>
    {
        public DtmItemListSchema()
        {
        }

        /// <summary>
        /// Targets that are not DataInfo, including null, are ignored silently, so nothing is added
        /// for them.
        /// </summary>
        internal override void ParseFdtElement<TDataType>(string xml, TDataType deviceClass)
        {
            DataInfo dataInfo = deviceClass as DataInfo;

            if (dataInfo == null)
                return;

            this.ParseDeviceDataItems(GetElement(xml, DtmItemListSchemaInfo.ELMT_DATA_ITEMS), dataInfo);
        }

        private void ParseDeviceDataItems(string xml, DataInfo dataInfo)
        {
            if (xml == null)
                return;

            // A missing data or group list is treated as empty, so an items element holding only
            // groups, or only data, still parses.
            foreach (string dataXml in GetElements(xml, DtmItemListSchemaInfo.ELMT_DATA) ?? Enumerable.Empty<string>())
                this.ParseData(dataXml, dataInfo);
            foreach (string groupXml in GetElements(xml, DtmItemListSchemaInfo.ELMT_GROUP) ?? Enumerable.Empty<string>())
                this.ParseDataGroup(groupXml, dataInfo);
        }

        private void ParseData(string xml, DataInfo dataInfo)
        {
            if (xml == null)
                return;

            // The id, name and datatype attributes are read as required, while description, the
            // access flags and the descriptor are optional.
            string id = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_ID, true);
            string name = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_NAME, true);
            string description = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_DESCRIPTION, false);

            bool? readAccess = GetAttribute<bool>(xml, DtmItemListSchemaInfo.ATTR_READ_ACCESS, false);
            bool? writeAccess = GetAttribute<bool>(xml, DtmItemListSchemaInfo.ATTR_WRITE_ACCESS, false);
            string dataType = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_DATATYPE, true);

            // A missing description is stored as an empty string rather than null.
            description = description == null ? string.Empty : description;

            //update old versions to platform independent fdt3.0 lib..
            DatatypeInfo datatypeInfo = null;

            // The type name is upper-cased with the invariant culture before matching, so the
            // comparison does not depend on the current culture's casing rules.
            switch (dataType.ToUpper(System.Globalization.CultureInfo.InvariantCulture))
            {
                case DtmItemListSchemaInfo.TYPE_BIT:
                    datatypeInfo = new DatatypeInfo(Datatype.Bit);
                    break;
                case DtmItemListSchemaInfo.TYPE_BITEARRAY:
                    datatypeInfo = new DatatypeInfo(Datatype.Bitenumeration);
                    break;
                case DtmItemListSchemaInfo.TYPE_FLTEARRAY:
                    datatypeInfo = new DatatypeInfo(Datatype.FloatEarray);
                    break;
                case DtmItemListSchemaInfo.TYPE_FLOAT:
                    datatypeInfo = new DatatypeInfo(Datatype.Float);
                    break;
                case DtmItemListSchemaInfo.TYPE_INT:
                case DtmItemListSchemaInfo.TYPE_INTEGER:
                case DtmItemListSchemaInfo.TYPE_INTEGER32:
                    datatypeInfo = new DatatypeInfo(Datatype.Integer);
                    break;
                case DtmItemListSchemaInfo.TYPE_STRING:
                    datatypeInfo = new DatatypeInfo(Datatype.String);
                    break;
                case DtmItemListSchemaInfo.TYPE_UINT:
                    datatypeInfo = new DatatypeInfo(Datatype.Unsigned);
                    break;
                case DtmItemListSchemaInfo.TYPE_ENUM:
                    datatypeInfo = new DatatypeInfo(Datatype.Enumeration);
                    break;
                case DtmItemListSchemaInfo.TYPE_TIME:
                    datatypeInfo = new DatatypeInfo(Datatype.OctetBased);
                    break;
                case DtmItemListSchemaInfo.TYPE_TIMEVALUE:
                    datatypeInfo = new DatatypeInfo(Datatype.OctetBased);
                    break;
                case DtmItemListSchemaInfo.TYPE_SIGNATURE:
                    datatypeInfo = new DatatypeInfo(Datatype.OctetBased);
                    break;
                // Time, time value, signature and any unrecognised type name all map to
                // OctetBased, so an unknown type never stops parsing.
                default:
                    datatypeInfo = new DatatypeInfo(Datatype.OctetBased);
                    break;
            }

            // A missing read flag counts as readable, but a missing write flag counts as not
            // writable. For example, with neither attribute present the item is created with read
            // true and write false.
            AccessibleData data = new global::Fdt.Dtm.DataAccess.Data(id, name, description, readAccess == null || readAccess.Value, writeAccess != null && writeAccess.Value, datatypeInfo);

            // A data element that has a group child is rebuilt as UnitData with the same values in
            // place of the plain Data created above.
            if (GetElement(xml, DtmItemListSchemaInfo.ELMT_GROUP) != null)
            {
                data = new UnitData(id, name, description, readAccess == null || readAccess.Value, writeAccess != null && writeAccess.Value, datatypeInfo);
            }

            IEnumerable<string> infos = GetElements(xml, DtmItemListSchemaInfo.ELMT_INFO);

            if (infos != null && infos.Count() > 0)
            {
                // Each info child becomes one SemanticInfo built from its reference id and its
                // semantic attribute, both read as required.
                foreach (SemanticInfo sinfo in infos.Select(e => new SemanticInfo(GetAttributeToClass<string>(e, DtmItemListSchemaInfo.ATTR_REFERENCEID, true), GetAttributeToClass<string>(e, DtmItemListSchemaInfo.ATTR_SEMANTIC, true))))
                    data.SemanticInfos.Add(sinfo);
            }


            string descriptor = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_DESCRIPTOR, false);

            // The descriptor is set only when the attribute is present, so an absent attribute
            // leaves the item's own default in place.
            if (descriptor != null)
                data.Descriptor = descriptor;

            dataInfo.DeviceDataItems.Add(data);
        }

        private void ParseDataGroup(string xml, DataInfo dataInfo)
        {
            if (xml == null)
                return;

            // Children are gathered in a separate list so the finished group can be added to its
            // parent as a single item.
            FdtList<DataItem> DataGroupItems = new FdtList<DataItem>();

            string name = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_NAME, true);
            string description = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_DESCRIPTION, false);

            foreach (string dataXml in GetElements(xml, DtmItemListSchemaInfo.ELMT_DATA))
                this.ParseData(dataXml, DataGroupItems);
            foreach (string groupXml in GetElements(xml, DtmItemListSchemaInfo.ELMT_GROUP))
                this.ParseDataGroup(groupXml, DataGroupItems);

            // The collected children pass through Fdt3DatatypeHelper.GetValidList before they
            // become the group's item list, and the group itself is added at the top level of
            // DeviceDataItems.
            dataInfo.DeviceDataItems.Add(new DataGroup(name, description, Fdt3DatatypeHelper.GetValidList(DataGroupItems)));
        }

        /// <summary>
        /// Handles nested groups, adding the finished group to the parent group's list instead of
        /// to DataInfo, and recursing once for each further level of nesting.
        /// </summary>
        private void ParseDataGroup(string xml, FdtList<DataItem> dataGroupItems)
        {
            if (xml == null)
                return;

            FdtList<DataItem> DataGroupItems = new FdtList<DataItem>();

            string name = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_NAME, true);
            string description = GetAttributeToClass<string>(xml, DtmItemListSchemaInfo.ATTR_DESCRIPTION, false);

            foreach (string dataXml in GetElements(xml, DtmItemListSchemaInfo.ELMT_DATA))
                this.ParseData(dataXml, DataGroupItems);
            foreach (string groupXml in GetElements(xml, DtmItemListSchemaInfo.ELMT_GROUP))
                this.ParseDataGroup(groupXml, DataGroupItems);

            dataGroupItems.Add(new DataGroup(name, description, Fdt3DatatypeHelper.GetValidList(DataGroupItems)));
        }

    }

}
