/*
 * Builds the menu data objects an offline HART session exposes for uploading and downloading a
 * dataset, and the per-function menus beneath them. Each menu is a public EDDMenuDataObject field
 * whose constructor receives a static method group, so its decorator attributes come from a
 * callback and are not passed in as a finished array. Every menu here starts with the same three
 * attributes: no constraints, window style and read-write access. The download root and the
 * dataset restore and clone menus add a dynamic item list bound to a dependency type and parameter
 * paths. The numbered instance menus use a fixed item list and declare no dependency.
 */
using System;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Frameworks.DeviceApplicationModules.Services.Software;
using Code = CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstraintCodeAttribute;
using CoDIA.Frameworks.DeviceApplicationModules.Services.Software.Protocol.Interfaces;
using CoDIA.Frameworks.DeviceApplicationModules.DataServices.Interfaces;
using CoDIA.Frameworks.DeviceApplicationModules.Services;
using CoDIA.Frameworks.DeviceApplicationModules.Enumerations;

#pragma warning disable 4014

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class UpDownloadDatasetOfflineMenuContainer : HARTOfflineSessionBase
	{
		/// <summary>
		/// Attribute factory for the download root menu. It is static because a C# field
		/// initializer cannot refer to an instance method, and the Download_Root field below is
		/// built in its initializer.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Download_Root_Attrs()
		{
// The item list is dynamic and is passed as a Type, not as an instance, together with a
// two-element flag array; the restore and clone menus use the list constructor without flags. The
// dependency ties Download_Root_MenuItemsList_GlobalDep to the single path
// Parameters.UpDownloadDatasetParameter, which, unlike the paths used further down, has no "$."
// prefix.
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new DynamicEDDMenuValueListAttribute(typeof(Download_Root_MenuItemsList), new Boolean[] {true,true}), new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Download_Root_MenuItemsList_GlobalDep), "Parameters.UpDownloadDatasetParameter")};
// Each call allocates a new array and new attribute objects, so nothing is shared between calls or
// between menus.
return __attributeArray;
		}
		/// <summary>
		/// Receives the factory as a delegate, not its result, so EDDMenuDataObject decides when
		/// the attributes are produced. Instance field initializers run in textual order before the
		/// base constructor, so these fields exist once any HARTOfflineSessionBase constructor code
		/// runs.
		/// </summary>
		public EDDMenuDataObject Download_Root = new EDDMenuDataObject(Download_Root_Attrs);
		/// <summary>
		/// Attribute factory for the dataset restore menu, which is built the same way as the root
		/// but watches many parameters instead of one.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Download_Dataset_Restore_Attrs()
		{
// The dependency lists 28 paths: the two active-instance selectors (module info and
// pulse/frequency/state) followed by 26 PFS parameters with the suffix _1.
// Restore_DynamicInstanceDep receives them in this order, so adding, removing or reordering a path
// changes what that dependency type is given.
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new DynamicEDDMenuValueListAttribute(typeof(Download_Dataset_Restore_MenuItemsList)), new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Download_Dataset_Restore_DynamicInstanceDep), "$.Parameters.ModuleInfo_ActInstance", "$.Parameters.PulseFrequencyState_ActInstance", "$.Parameters.PFS_FrequencyDamping_1", "$.Parameters.PFS_FrequencyFailsafeMode_1", "$.Parameters.PFS_FrequencyFailsafeValue_1", "$.Parameters.PFS_FrequencyInputSelector_1", "$.Parameters.PFS_FrequencyMaxFrequency_1", "$.Parameters.PFS_FrequencyMaxValue_1", "$.Parameters.PFS_FrequencyMeasuringMode_1", "$.Parameters.PFS_FrequencyMinFrequency_1", "$.Parameters.PFS_FrequencyMinValue_1", "$.Parameters.PFS_OperatingMode_1", "$.Parameters.PFS_OutSignalInvert_1", "$.Parameters.PFS_PulseFailsafeMode_1", "$.Parameters.PFS_PulseInputSelector_1", "$.Parameters.PFS_PulseMeasuringMode_1", "$.Parameters.PFS_PulseValue_1", "$.Parameters.PFS_PulseWidth_1", "$.Parameters.PFS_StateSwitchOffDelay_1", "$.Parameters.PFS_StateSwitchOffValue_1", "$.Parameters.PFS_StateSwitchOnDelay_1", "$.Parameters.PFS_StateSwitchOnValue_1", "$.Parameters.PFS_StateMode_1", "$.Parameters.PFS_MessageSelector_1", "$.Parameters.PFS_LimitCheckSelector_1", "$.Parameters.PFS_DirectionCheckSelector_1", "$.Parameters.PFS_StateValueSelector_1", "$.Parameters.PFS_StateFailsafeMode_1")};
return __attributeArray;
		}
		/// <summary>
		/// Public so the session framework and the item lists can address the restore menu as a
		/// field of the session.
		/// </summary>
		public EDDMenuDataObject Download_Dataset_Restore = new EDDMenuDataObject(Download_Dataset_Restore_Attrs);
		/// <summary>
		/// Attribute factory for the dataset clone menu; apart from its item list and dependency
		/// types it matches the restore factory above.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Download_Dataset_Clone_Attrs()
		{
// Declares the same 28 paths, in the same order, as the restore menu, each pointing at
// Download_Dataset_Clone_DynamicInstanceDep. If the watched parameter set changes for restore,
// this list is the matching one to compare against.
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new DynamicEDDMenuValueListAttribute(typeof(Download_Dataset_Clone_MenuItemsList)), new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Download_Dataset_Clone_DynamicInstanceDep), "$.Parameters.ModuleInfo_ActInstance", "$.Parameters.PulseFrequencyState_ActInstance", "$.Parameters.PFS_FrequencyDamping_1", "$.Parameters.PFS_FrequencyFailsafeMode_1", "$.Parameters.PFS_FrequencyFailsafeValue_1", "$.Parameters.PFS_FrequencyInputSelector_1", "$.Parameters.PFS_FrequencyMaxFrequency_1", "$.Parameters.PFS_FrequencyMaxValue_1", "$.Parameters.PFS_FrequencyMeasuringMode_1", "$.Parameters.PFS_FrequencyMinFrequency_1", "$.Parameters.PFS_FrequencyMinValue_1", "$.Parameters.PFS_OperatingMode_1", "$.Parameters.PFS_OutSignalInvert_1", "$.Parameters.PFS_PulseFailsafeMode_1", "$.Parameters.PFS_PulseInputSelector_1", "$.Parameters.PFS_PulseMeasuringMode_1", "$.Parameters.PFS_PulseValue_1", "$.Parameters.PFS_PulseWidth_1", "$.Parameters.PFS_StateSwitchOffDelay_1", "$.Parameters.PFS_StateSwitchOffValue_1", "$.Parameters.PFS_StateSwitchOnDelay_1", "$.Parameters.PFS_StateSwitchOnValue_1", "$.Parameters.PFS_StateMode_1", "$.Parameters.PFS_MessageSelector_1", "$.Parameters.PFS_LimitCheckSelector_1", "$.Parameters.PFS_DirectionCheckSelector_1", "$.Parameters.PFS_StateValueSelector_1", "$.Parameters.PFS_StateFailsafeMode_1")};
return __attributeArray;
		}
		/// <summary>
		/// Clone counterpart of Download_Dataset_Restore, built from the factory just above.
		/// </summary>
		public EDDMenuDataObject Download_Dataset_Clone = new EDDMenuDataObject(Download_Dataset_Clone_Attrs);
		/// <summary>
		/// Built like the other menus from a static factory, Upload_Root_Attrs. Because a method
		/// group referring to a static method is resolved at compile time, where that factory is
		/// declared does not affect this initializer.
		/// </summary>
		public EDDMenuDataObject Upload_Root = new EDDMenuDataObject(Upload_Root_Attrs);
		/// <summary>
		/// First of the numbered instance menus. Unlike the download menus, these carry a constant
		/// item list and no dependency attribute, so nothing in their attributes refers to a
		/// parameter path.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] PulseFrequencyState_Menu_Instance_1_Attrs()
		{
// ConstantEDDMenuValueListAttribute takes only the item list type; no flags or dependency are
// given, which is the only difference from the dynamic menus besides the list kind.
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(PulseFrequencyState_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// The suffix _1 matches the _1 on the PFS parameters watched by the restore and clone
		/// menus.
		/// </summary>
		public EDDMenuDataObject PulseFrequencyState_Menu_Instance_1 = new EDDMenuDataObject(PulseFrequencyState_Menu_Instance_1_Attrs);
		/// <summary>
		/// The inventory counter menus come in three numbered instances, each with its own factory
		/// and its own item list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Instance 1 of three counter menus; each instance is a separate field, so the framework
		/// can address every one of them by name.
		/// </summary>
		public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_1 = new EDDMenuDataObject(TotalInventoryCounter_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_2_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_2_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Instance 2 differs from instance 1 only in its item list type.
		/// </summary>
		public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_2 = new EDDMenuDataObject(TotalInventoryCounter_Menu_Instance_2_Attrs);
		private static DataObjectDecoratorAttributeBase[] TotalInventoryCounter_Menu_Instance_3_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(TotalInventoryCounter_Menu_Instance_3_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Instance 3, the last counter menu; adding a fourth would need a new factory, item list
		/// type and field in the same pattern.
		/// </summary>
		public EDDMenuDataObject TotalInventoryCounter_Menu_Instance_3 = new EDDMenuDataObject(TotalInventoryCounter_Menu_Instance_3_Attrs);
		/// <summary>
		/// Factory for the HART input menu, which has a single instance.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HARTInput_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(HARTInput_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		public EDDMenuDataObject HARTInput_Menu_Instance_1 = new EDDMenuDataObject(HARTInput_Menu_Instance_1_Attrs);
		/// <summary>
		/// The burst message menus, like the counters, have three numbered instances, each with its
		/// own item list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// First burst message menu instance.
		/// </summary>
		public EDDMenuDataObject HARTBurstMessage_Menu_Instance_1 = new EDDMenuDataObject(HARTBurstMessage_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_2_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_2_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Second burst message menu instance; only its item list type differs from the first.
		/// </summary>
		public EDDMenuDataObject HARTBurstMessage_Menu_Instance_2 = new EDDMenuDataObject(HARTBurstMessage_Menu_Instance_2_Attrs);
		private static DataObjectDecoratorAttributeBase[] HARTBurstMessage_Menu_Instance_3_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(HARTBurstMessage_Menu_Instance_3_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Third and last burst message menu instance.
		/// </summary>
		public EDDMenuDataObject HARTBurstMessage_Menu_Instance_3 = new EDDMenuDataObject(HARTBurstMessage_Menu_Instance_3_Attrs);
		private static DataObjectDecoratorAttributeBase[] CurrentOutput_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(CurrentOutput_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Current output menu, single instance, same constant-list pattern.
		/// </summary>
		public EDDMenuDataObject CurrentOutput_Menu_Instance_1 = new EDDMenuDataObject(CurrentOutput_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] Supervision_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(Supervision_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Supervision menu, single instance.
		/// </summary>
		public EDDMenuDataObject Supervision_Menu_Instance_1 = new EDDMenuDataObject(Supervision_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] Standard_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(Standard_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Standard menu, single instance.
		/// </summary>
		public EDDMenuDataObject Standard_Menu_Instance_1 = new EDDMenuDataObject(Standard_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] CDIEthernet_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(CDIEthernet_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// CDIEthernet menu, single instance.
		/// </summary>
		public EDDMenuDataObject CDIEthernet_Menu_Instance_1 = new EDDMenuDataObject(CDIEthernet_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] HARTOutput_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(HARTOutput_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// HART output menu, the output counterpart of the HART input menu above.
		/// </summary>
		public EDDMenuDataObject HARTOutput_Menu_Instance_1 = new EDDMenuDataObject(HARTOutput_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] Device_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(Device_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Device menu, single instance.
		/// </summary>
		public EDDMenuDataObject Device_Menu_Instance_1 = new EDDMenuDataObject(Device_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] Flow_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(Flow_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Flow menu, single instance.
		/// </summary>
		public EDDMenuDataObject Flow_Menu_Instance_1 = new EDDMenuDataObject(Flow_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] MIDSensor_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(MIDSensor_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// MIDSensor menu, single instance.
		/// </summary>
		public EDDMenuDataObject MIDSensor_Menu_Instance_1 = new EDDMenuDataObject(MIDSensor_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] Display_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(Display_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Display menu, single instance.
		/// </summary>
		public EDDMenuDataObject Display_Menu_Instance_1 = new EDDMenuDataObject(Display_Menu_Instance_1_Attrs);
		private static DataObjectDecoratorAttributeBase[] SystemUnit_Menu_Instance_1_Attrs()
		{
DataObjectDecoratorAttributeBase[] __attributeArray = {new NoConstraintsAttribute(), new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MENUSTYLE_WINDOW), new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.MENUMETHODACCESS_RW), new ConstantEDDMenuValueListAttribute(typeof(SystemUnit_Menu_Instance_1_MenuItemsList))};
return __attributeArray;
		}
		/// <summary>
		/// Last menu field in this file; like the rest, it is created when the session object is
		/// constructed, not on first use.
		/// </summary>
		public EDDMenuDataObject SystemUnit_Menu_Instance_1 = new EDDMenuDataObject(SystemUnit_Menu_Instance_1_Attrs);
	}
}
