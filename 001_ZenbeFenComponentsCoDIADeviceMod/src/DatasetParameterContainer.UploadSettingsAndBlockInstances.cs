/*
 * Static methods each build a fresh array of decorator attributes that describes one data object:
 * its default value, constraints, enumerated value list, label, visibility, dependencies and HART
 * communication settings. Most of them follow one four-attribute pattern for block instance counts
 * and differ only in the default count and the first HART configuration number. Two of the sets
 * name fields of this class by string in a DependencyAttribute, which ties them to the public
 * fields declared at the top. Each method returns a new array on every call, so a caller cannot
 * change the set another call receives.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.EDDDataTypes.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.EDDDataTypes.ListItem;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// Holds three public data object fields next to the private attribute-set builders, which are
	/// kept as static methods rather than shared static arrays.
	/// </summary>
	public class DatasetParameterContainer : DataObjectContainerBase
	{

		/// <summary>
		/// The name LocalUserLevel is repeated as a string in the DependencyAttribute of the clock
		/// accuracy set; the compiler does not check that string against this field, so a rename
		/// leaves the string unchanged.
		/// </summary>
		public EDDI32DataObject LocalUserLevel;
		/// <summary>
		/// Named as a string in the DependencyAttribute of the upload/download set. It is a 16-bit
		/// enumerated object, matching the U16 default and the 16-bit NoYes list in its own
		/// attribute set.
		/// </summary>
		public EDDEnumerated16DataObject OfflineConfiguration_SelectionOk_Local;
		/// <summary>
		/// Named as a string in the same DependencyAttribute as the selection field, listed first
		/// there; no attribute set for it appears in this class.
		/// </summary>
		public EDDEnumerated16DataObject STD_UDLOperationCode_1;
		/// <summary>
		/// Carries only a no-constraints marker and a constant 16-bit default of 269, with no
		/// read/write or HART configuration attribute, unlike the block instance sets.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] CountUploadParameter_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new NoConstraintsAttribute(),
										 new ConstantU16DefaultAttribute(269) };
		}

		/// <summary>
		/// Combines a dependency on two fields with a value list that is built at call time: each
		/// call creates a DownloadDataset_ENUM16 and takes its complete list, so changes to that
		/// list show up in the next array built. The enumeration validation rule checks values
		/// against that list, and the dynamic default starts at 0.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] UpDownloadDatasetParameter_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{new NoConstraintsAttribute(),
										 new NotPersistentAttribute(),
										 new DeviceReadableWritableAttribute(true, false),
										 new AutoSynchronizeOnlineOfflineAttribute(),
										 new DependencyAttribute(typeof (UpDownloadDatasetParameter_GlobalDep),"STD_UDLOperationCode_1", "OfflineConfiguration_SelectionOk_Local"),
										 new DynamicU16DefaultAttribute(0),
										new DynamicEDDEnumeratedListAttribute(new DownloadDataset_ENUM16().GetList().GetCompleteList(), true, true),
										 new ConstraintAttribute(typeof(EDDEnumValidationRule)) };
		}


		/// <summary>
		/// Hidden from view and given a constant default of 32979 from the 16-bit NoYes
		/// enumeration, with an empty help link. The label attribute takes a resource name, key,
		/// identifier and two fallback strings.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] OfflineConfiguration_SelectionOk_Local_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new NoConstraintsAttribute(),
										new NotVisibleAttribute(),
										new ConstantHelpLinkAttribute(""),
										new ConstantU16DefaultAttribute(32979),
										new ConstantEDDEnumeratedListAttribute(typeof(NoYes_ENUM16)),
										new ConstraintAttribute(typeof (EDDEnumValidationRule)),
										new ConstantLabelAttribute("DeviceModelResources", "SelectionOk", "2641450a-05e6-91d0-dbfc-d2a8bcc4f001", "Selection ok ?", "no desription available") };
		}

		/// <summary>
		/// First of 22 block instance sets with the same shape: readable/writable flags (true,
		/// false), no constraints, a constant 32-bit default count, and a four-argument HART
		/// configuration whose last three arguments are always 0, 65535 and 4.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] ConstAnalog_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(28, 0, 65535, 4) };
		}

		/// <summary>
		/// Same pattern as the other instance sets; here the HART configuration starts with 19 and
		/// the default count is 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] BlockTransfer_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(19, 0, 65535, 4) };
		}

		/// <summary>
		/// One of the few instance sets with a default other than 1: the count here is 5.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] ModuleInfo_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(5),
										new CommunicationConfigHARTAttribute(12, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] PulseFrequencyState_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(33, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] HeartbeatTechnology_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(24, 0, 65535, 4) };
		}

		/// <summary>
		/// Default count of 3, as in the HART burst message set.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(3),
										new CommunicationConfigHARTAttribute(11, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] HARTInput_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(35, 0, 65535, 4) };
		}

		/// <summary>
		/// Uses 45, the highest first HART argument in these sets; all the others fall between 11
		/// and 35.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(3),
										new CommunicationConfigHARTAttribute(45, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] ConstDigital_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(29, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] Debug_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(30, 0, 65535, 4) };
		}

		/// <summary>
		/// The first HART arguments across the 22 instance sets are all different, and no two of
		/// them share one; when adding a set, check a new value against these.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] CurrentOutput_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(34, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] Supervision_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(16, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] Standard_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(14, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] CDIEthernet_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(32, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] HARTOutput_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(26, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] Device_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(18, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] Flow_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(15, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] MIDSensor_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(23, 0, 65535, 4) };
		}

		/// <summary>
		/// Has the largest default count of the instance sets, 8.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HeartbeatResultsMIDSensor_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(8),
										new CommunicationConfigHARTAttribute(25, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] Display_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(27, 0, 65535, 4) };
		}

		private static DataObjectDecoratorAttributeBase[] SystemUnit_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(13, 0, 65535, 4) };
		}

		/// <summary>
		/// Last of the instance sets, with first HART argument 17 and default count 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] InventoryCounter_ActInstance_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NoConstraintsAttribute(),
										new ConstantU32DefaultAttribute(1),
										new CommunicationConfigHARTAttribute(17, 0, 65535, 4) };
		}
		/// <summary>
		/// Differs from the instance sets in several ways: it uses the one-argument HART
		/// configuration overload (282), an 8-bit default of 39 matching the 8-bit clock accuracy
		/// enumeration, and a dynamic list built from a type rather than from a ready list. It also
		/// depends on LocalUserLevel, is excluded from printing, and carries a user-level validity
		/// of 4.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] CDIIP_PTPClockAccuracy_1_Attrs()
		{
			// Both the dependency and the user-level validity attributes appear here, so
			// LocalUserLevel is named once by string in this set.
			return new DataObjectDecoratorAttributeBase[]{
										new DeviceReadableWritableAttribute(true, false),
										new NotPrintableAttribute(),
										new CommunicationConfigHARTAttribute(282),
										new ConstantHelpLinkAttribute(""),
										new ConstantU8DefaultAttribute(39),
										new DynamicEDDEnumeratedListAttribute(typeof(PreciseTimeClockAccuracy_ENUM8)),
										new ConstraintAttribute(typeof (EDDEnumValidationRule)),
										new DependencyAttribute(typeof(CDIIP_PTPClockAccuracy_1_GlobalDep), "LocalUserLevel"),
										new ConstantLabelAttribute("DeviceModelResources", "PTPClockAccuracy", "a5d4cafe-ddec-938c-c1ce-c6e1b37ecc52", "PTP Clock Acc.", "no description available"),
										new UserLevelValidityAttribute(4) };
		}

	}
}
