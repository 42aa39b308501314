namespace MelmeNix.Runtime.Fdt1Runtime.Project
{
	using System;
	using System.Collections.Generic;
	using System.Globalization;
	using System.Linq;

	using Fdt;
	using Fdt.Datatypes;
	using Fdt.Dtm.DataAccess;

	using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.Deserialization;
	using MelmeNix.Runtime.Fdt1Runtime.CompatibilityTools.XmlConverter.SchemaInfo;
	using MelmeNix.Runtime.ComponentImplementation.Utilities;

	/// <summary>
	/// Class representing the DTM item list schema. Derived from <see cref="DeserializerSchemaBase{T}"/>.
	/// </summary>
	internal partial class DtmItemListSchema : DeserializerSchemaBase<DtmItemListSchemaInfo>
	{
		#region Internal methods

		/// <summary>
		/// Parses the FDT element and fills the appropriate fields of the FDT object.
		/// </summary>
		/// <param name="element">Element to be parsed.</param>
		/// <param name="input">FDT object to be filled.</param>
		internal override void ParseFdtElement<TDataType>(string element, TDataType input)
		{
			// Any input that is not a DataInfo is left untouched, so callers get no error for an
			// unsupported target type.
			DataInfo dataInfo = input as DataInfo;
			if (dataInfo == null)
			{
				return;
			}

			// Only the first DtmItemInfoList element is read; all its DtmItemInfo and
			// DtmItemInfoGroup elements are parsed.
			ParseDtmItemInfoListElement(GetElement(element, "DtmItemInfoList"), dataInfo);
		}

		#endregion

		#region Private methods

		/// <summary>
		/// Parses the DtmItemInfoList element.
		/// </summary>
		/// <param name="element">Element to be parsed.</param>
		/// <param name="dataInfo">The data information object to be filled up.</param>
		private static void ParseDtmItemInfoListElement(string element, DataInfo dataInfo)
		{
			// The items are added before the groups, so DeviceDataItems keeps that order.
			foreach (string item in GetElements(element, "DtmItemInfo"))
				ParseDtmItemInfoElement(item, dataInfo);
			foreach (string group in GetElements(element, "DtmItemInfoGroup"))
				ParseDtmItemInfoGroupElement(group, dataInfo);
		}

		/// <summary>
		/// Parses the DtmItemInfo element.
		/// </summary>
		/// <param name="element">Element to be parsed.</param>
		/// <param name="dataInfo">The data information object to be filled up.</param>
		private static void ParseDtmItemInfoElement(string element, DataInfo dataInfo)
		{
			// A missing element adds nothing, which lets callers pass GetElement results without
			// checking them.
			if (element == null)
			{
				return;
			}

			string id = GetAttributeToClass<string>(element, "fdt:id", true);
			string name = GetAttributeToClass<string>(element, "fdt:name", true);
			string label = GetAttributeToClass<string>(element, "label", false);
			bool? readAccess = GetAttribute<bool>(element, "fdt:readAccess", false);
			bool? writeAccess = GetAttribute<bool>(element, "fdt:writeAccess", false);
			string dataType = GetAttributeToClass<string>(element, "fdt:dataType", true);

			DatatypeInfo datatypeInfo = null;
			AccessibleData data = null;
			// A missing readAccess attribute counts as readable, while a missing writeAccess
			// attribute counts as not writable.
			bool isReadable = readAccess.HasValue ? readAccess.Value : true;
			bool isWritable = writeAccess.HasValue && writeAccess.Value;
			label = label == null ? string.Empty : label;
			// Matching is case-insensitive and culture-independent, so "float" and "Float" both
			// map to Float.
			switch (dataType.ToUpper(CultureInfo.InvariantCulture))
			{
				case "FLOAT":
					datatypeInfo = new DatatypeInfo(Datatype.Float);
					break;
				case "DOUBLE":
					datatypeInfo = new DatatypeInfo(Datatype.Double);
					break;
				case "BYTE":
					datatypeInfo = new DatatypeInfo(Datatype.Byte);
					break;
				case "INT":
					datatypeInfo = new DatatypeInfo(Datatype.Integer);
					break;
				case "UNSIGNED":
					datatypeInfo = new DatatypeInfo(Datatype.Unsigned);
					break;
				// Date, time and combined date-time values all share the single Datetime type.
				case "DATE":
				case "TIME":
				case "DATEANDTIME":
					datatypeInfo = new DatatypeInfo(Datatype.Datetime);
					break;
				case "DURATION":
					datatypeInfo = new DatatypeInfo(Datatype.Duration);
					break;
				case "ASCII":
					datatypeInfo = new DatatypeInfo(Datatype.Ascii);
					break;
				case "BINARY":
					datatypeInfo = new DatatypeInfo(Datatype.Binary);
					break;
				case "ENUMERATOR":
					datatypeInfo = new DatatypeInfo(Datatype.Enumeration);
					break;
				// Unknown type names fall back to Binary instead of failing.
				default:
					datatypeInfo = new DatatypeInfo(Datatype.Binary);
					break;
			}

			data = new Data(id, name, label, isReadable, isWritable, datatypeInfo);
			// An item that holds a nested DtmItemInfoGroup becomes a UnitData, which replaces the
			// Data built above. The nested group itself is not parsed here.
			if (GetElement(element, "DtmItemInfoGroup") != null)
			{
				data = new UnitData(id, name, label, isReadable, isWritable, datatypeInfo);
			}

			string[] nodes = GetElements(element, "fdt:SemanticInformation");
			// Each SemanticInformation node requires both applicationDomain and semanticId.
			if (nodes != null && nodes.Length > 0)
			{
				foreach (var semanticInfo in nodes.Select(semanticInformation => new SemanticInfo(
					GetAttributeToClass<string>(semanticInformation, "applicationDomain", true),
					GetAttributeToClass<string>(semanticInformation, "semanticId", true))))
				{
					data.SemanticInfos.Add(semanticInfo);
				}
			}

			string descriptor = GetAttributeToClass<string>(element, "fdt:descriptor", false);
			// Descriptor is set only when present, so the default from the constructor is kept
			// otherwise.
			if (descriptor != null)
			{
				data.Descriptor = descriptor;
			}

			dataInfo.DeviceDataItems.Add(data);
		}

		/// <summary>
		/// Parses the DtmItemInfoGroup element.
		/// </summary>
		/// <param name="element">Element to be parsed.</param>
		/// <param name="dataInfo">The data information object to be filled up.</param>
		private static void ParseDtmItemInfoGroupElement(string element, DataInfo dataInfo)
		{
			if (element == null)
			{
				return;
			}

			// Child items are gathered first, so the group is built and added to its parent only
			// after all nesting below it has been parsed.
			FdtList<DataItem> dataInfoItems = new FdtList<DataItem>();
			string name = GetAttributeToClass<string>(element, "fdt:name", true);
			string label = GetAttributeToClass<string>(element, "label", false);
			foreach (string item in GetElements(element, "DtmItemInfo"))
				ParseDtmItemInfoElement(item, dataInfoItems);
			// Recursion follows nested groups.
			foreach (string group in GetElements(element, "DtmItemInfoGroup"))
				ParseDtmItemInfoGroupElement(group, dataInfoItems);
			// The children pass through GetValidList before the group is built.
			dataInfo.DeviceDataItems.Add(new DataGroup(name, label, FdtDatatypeHelper.GetValidList<DataItem>(dataInfoItems)));
		}

		/// <summary>
		/// Parses the DtmItemInfoGroup element.
		/// </summary>
		/// <param name="element">Element to be parsed.</param>
		/// <param name="dataInfo">List of DataInfo is filled up with the result.</param>
		private static void ParseDtmItemInfoGroupElement(string element, FdtList<DataItem> dataInfo)
		{
			// This overload adds to a parent group's child list instead of to the DataInfo, and
			// otherwise mirrors the DataInfo overload.
			if (element == null)
			{
				return;
			}

			FdtList<DataItem> dataInfoItems = new FdtList<DataItem>();
			string name = GetAttributeToClass<string>(element, "fdt:name", true);
			string label = GetAttributeToClass<string>(element, "label", false);
			foreach (string item in GetElements(element, "DtmItemInfo"))
				ParseDtmItemInfoElement(item, dataInfoItems);
			foreach (string group in GetElements(element, "DtmItemInfoGroup"))
				ParseDtmItemInfoGroupElement(group, dataInfoItems);
			dataInfo.Add(new DataGroup(name, label, FdtDatatypeHelper.GetValidList<DataItem>(dataInfoItems)));
		}

		#endregion
	}
}
