#pragma warning disable 108
using ZenbeFen.Components.CoDIA.DataObjects.ProDeviceModel.References.Datentypen;
using ZenbeFen.Components.Extension.DataObjects.Frameworks.EquipmentDeviceModel;
using ZenbeFen.Components.Extension.DataObjects.Frameworks.EquipmentDeviceModel.References.Datentypen;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.CommunicationBehavior;
using CoDIA.Extension.Frameworks.DataObjects.DeviceModel;
using CoDIA.Extension.Frameworks.DataObjects.DeviceModel.DetailedProperty;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Framework.DeviceModel.DetailedProperty;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.DelegatorChildAttribute;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.MakeVisibleHidden;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Menu;
using CoDIA.Extension.Frameworks.EDDDataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.MCB;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.Interfaces.Base;
using System.Diagnostics;
using System.Diagnostics.Contracts;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetSessionOfflineMenuContainer : HARTOfflineSessionBase
	{
		#region static declarations for DataObject DataObjectResourceKey Attributes Collections
		/// <summary>
		/// Input page: a masked menu with read access whose items come from the matching nested
		/// _MenuItemsList type. Its user level check passes 1 with
		/// _String_Parameters_LocalUserLevel, as most menus here do. Only the heartbeat and sensor
		/// electronic module menus pass other values, 2 and 3.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTInputInputPage_1690006560_1231377116_1_Attrs()
		{
			// A new array is created on every call, so a caller that changes the returned array
			// does not affect later callers. In every method the entries come in the same order:
			// constraint, style, access, item list, label and, where present, user level. Only the
			// current output menu adds a dependency, which sits between its item list and its
			// label.
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_HARTInputInputPage_1690006560_1231377116_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "InputX", "a8cac9bc-a7cc-8eab-d8ca-c8bfafb55c40", "Input", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Device information page 1 is also masked and read-only. Its label has the description
		/// text "Tooling Page #36.1" rather than the "no description available" used by most menus
		/// here.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_DeviceInfoPage1_1692626498_1961183064_1_Attrs()
		{
			// The label entry holds the resource set, the key DeviceInformationX_1, an identifier,
			// the literal text and the description, in that order. Every label in this container
			// is built with the same five-argument form.
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_DeviceInfoPage1_1692626498_1961183064_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX_1", "17132122-344c-0125-40fc-bb7a7baa7fc8", "Device information 1", "Tooling Page #36.1"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		private static DataObjectDecoratorAttributeBase[] Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.SubMenu),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "ExtendedOrderCodeX", "c5ddeefd-bf08-8faa-a698-c5d0b6c97d73", "Extended order code @1", "Record"),
					};
		}

		/// <summary>
		/// Empty pipe detection page: masked, read-only, with the constant item list type of the
		/// same prefix and user level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetectionSelection_1706249590_563428578_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_EmptyPipeDetectionSelection_1706249590_563428578_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "EmptyPipeDetection", "85aae150-4f7a-1104-0f3e-daeb1cedf257", "Empty pipe detection", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Process parameters page: built the same way as the empty pipe detection page. Only the
		/// item list type and the label key, identifier and text differ.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_ProcessParametersPage_1708772557_1142674156_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_ProcessParametersPage_1708772557_1142674156_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "ProcessParameters", "3f4116f6-2d37-f207-1040-07351ad2b8f2", "Process parameters", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Current output 1 is the only menu here whose item list is declared with
		/// DynamicEDDMenuValueListAttribute rather than a constant list. That attribute receives
		/// two single-element bool arrays, each holding false, and the DependencyAttribute ties the
		/// nested _GlobalDep type to Parameters.CurrentOutput_ActInstance. If the parameter name
		/// changes, the string here must change with it.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutputSelection_1722825862_1121424190_1_Attrs()
		{
			// The style is OpenMethod instead of Masked. The item list type and the _GlobalDep
			// type must share the same generated prefix.
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new DynamicEDDMenuValueListAttribute(typeof (Offline_CurrentOutputSelection_1722825862_1121424190_1_MenuItemsList), new bool[]{false}, new bool[]{false}),
						new DependencyAttribute(typeof (Offline_CurrentOutputSelection_1722825862_1121424190_1_MenuItemsList_GlobalDep), new string[]{"Parameters.CurrentOutput_ActInstance"}),
						new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1", "5662102c-1d44-0b17-023c-f6d12beacf0c", "Current output 1", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// System units page for the expert view: masked, read-only, user level 1, with items from
		/// its own nested list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_SystemUnitsExpertPage_1728118317_1012299316_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_SystemUnitsExpertPage_1728118317_1012299316_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "391d151a-3747-deb1-a8c7-a1c6b0ddcd04", "System units", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Process values page: its label key is ProcessVariables, and it otherwise matches the
		/// other masked pages.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_ProcessValuesPage_1752801226_1135896965_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_ProcessValuesPage_1752801226_1135896965_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "ProcessVariables", "11471a0a-2f45-ec46-a505-cfb8caa386b3", "Process variables", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// First of three burst configuration menus. They differ only in the trailing index of the
		/// method and item list names and in the label key, identifier and text. Adding another
		/// instance means changing all of these together.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigX_1762106666_2118029393_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_HARTBurstConfigX_1762106666_2118029393_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_1", "1635432b-0544-2418-526a-f5bb4a8272a5", "Burst configuration 1", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Burst configuration 2 follows the same pattern with suffix _2. Its label identifier
		/// differs from the ones used for instances 1 and 3.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigX_1762106666_2118029393_2_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_HARTBurstConfigX_1762106666_2118029393_2_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_2", "1635432b-0544-2418-526a-f6bb4a8272a5", "Burst configuration 2", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Burst configuration 3 follows the same pattern with suffix _3. Its style, access and
		/// user level match the first two instances.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTBurstConfigX_1762106666_2118029393_3_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_HARTBurstConfigX_1762106666_2118029393_3_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration_3", "1635432b-0544-2418-526a-f7bb4a8272a5", "Burst configuration 3", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Diagnostic behavior menu: the resource key is EventLevel while the literal text reads
		/// "Diagnostic behavior", so a search by key and a search by displayed text find different
		/// strings.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EventClassConfiguration_1767103922_414131171_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_EventClassConfiguration_1767103922_414131171_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "EventLevel", "28782e1e-420a-f9a1-9ccb-978bdb9bd708", "Diagnostic behavior", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Heartbeat base settings for the expert view: an OpenMethod menu whose user level check
		/// passes 2 instead of the 1 used by most menus in this container.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_HeartbeatBaseSettingsExpert_1768281044_129948740_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "HeartbeatBaseSettings", "82c3c1ba-b5ea-22fb-eb44-e8f10efbdf42", "Heartbeat base settings", "no description available"),
						new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Administration page: masked, read-only, user level 1, with items from its own nested
		/// list type.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_AdministrationPage_1804139763_121608337_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_AdministrationPage_1804139763_121608337_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "Administration", "14343a25-2b43-8dce-b4e5-c7b1cbc58cd9", "Administration", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Sensor menu: OpenMethod style with a constant item list and user level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Sensors_1828870972_2144664700_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.OpenMethod),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_Sensors_1828870972_2144664700_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "Sensor", "e710efb5-5861-2136-3b65-3023295d4599", "Sensor", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// HART input selection page: a masked menu labelled through the key HARTInputX. This key
		/// is distinct from InputX, which the input page uses.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTInputSelectionPage_1847504969_1004902476_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_HARTInputSelectionPage_1847504969_1004902476_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "2f423626-203b-ea95-9ad9-998da27a75c7", "HART input", "no description available"),
						new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
					};
		}

		/// <summary>
		/// Sensor electronic module page: its user level check passes 3, the highest value among
		/// these menus. It is otherwise masked and read-only like the other pages.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_ISMInfoPage_1858459153_978562732_1_Attrs()
		{
			return new DataObjectDecoratorAttributeBase[]
					{
						new EDDMenuConstraintAttribute(),
						new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Masked),
						new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read),
						new ConstantEDDMenuValueListAttribute(typeof (Offline_ISMInfoPage_1858459153_978562732_1_MenuItemsList)),
						new ConstantLabelAttribute("DeviceModelResources", "SensorElectronicModule", "30394645-776e-247e-a8ce-91938b8369ce", "Sensor electronic module", "no description available"),
						new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel),
					};
		}

		#endregion
	}
}
