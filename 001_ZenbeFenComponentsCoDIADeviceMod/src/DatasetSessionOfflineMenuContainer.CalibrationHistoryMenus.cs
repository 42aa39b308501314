#pragma warning disable

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using global::CoDIA.Extension.EDDDataTypes;
	using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
	using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
	using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;

	public partial class DatasetSessionOfflineMenuContainer : HARTOfflineSessionBase
	{
		/// <summary>
		/// Describes a Menu-style entry at user level 1 with the label System units. Slot order
		/// comes from the indexes, not from the order of the statements. The user-level attribute
		/// is written second but is stored in the last slot, index 5. The array therefore reads:
		/// constraint, style, access, item list, label, user level.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_SystemUnits_605470556_1645818079_1_Attrs()
		{
			// The length must match the number of attributes assigned below. Every index from 0 to
			// 5 is set, and any index left unset would stay null in the returned array. To add an
			// attribute, grow this size and move the user-level entry to the new last index.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SystemUnits_605470556_1645818079_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SystemUnits", "addde2f3-0f15-b19e-90d3-979fb13b2361", "System units", "no description available");
			
			// Both the array and the attribute objects in it are created fresh on each call, so a
			// caller that changes the returned array does not affect later calls.
			return attrs;
		}
		
		/// <summary>
		/// Uses the same layout as the System units entry, but with Page style and user level 3.
		/// Only this page, the Logbook page and the Message formulas page use a level other than 1.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_SensPropertiesPage_609670868_1635201968_1_Attrs()
		{
			// Six slots: constraint at 0, style at 1, access at 2, item list at 3, label at 4 and
			// user level at 5.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SensPropertiesPage_609670868_1635201968_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Properties", "163337a6-cada-8c9d-d7d1-ccc9cec295bf", "Properties", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Menu-style entry at level 1. Its resource key, DiagnosticEventCategory, is looked up
		/// as written and is the only link to the localized text, so it is not derived from the
		/// method name.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_DiagnosticConfig_672244097_1342548974_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagnosticConfig_672244097_1342548974_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticEventCategory", "0f164419-3019-fe14-4961-2f2110118ece", "Diagnostic event category", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Page at level 1. Only this label, the Administration label and the three Totalizer
		/// labels carry a description other than "no description available".
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_CommonPFSPageExpert_681381843_1292735780_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CommonPFSPageExpert_681381843_1292735780_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput", "8e888085-1032-ee17-cd80-2332454d0021", "Pulse/frequency/switch output", "Page containing the parameters of PFS independent of the PFS mode");
			
			// The description string given in the label is the text this array carries for the
			// page.
			return attrs;
		}
		
		/// <summary>
		/// The only method here with seven slots, and the only one with the highest user level in
		/// this file, 4. NotPrintableAttribute takes index 1 and moves style, access, item list and
		/// label up by one index, so the user-level attribute sits at 6.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_MessageFormulas_691475899_324958438_1_Attrs()
		{
			// The size is 7 because of the extra NotPrintable entry. As a result, the same index
			// holds a different attribute type here than in the six-slot methods. For example,
			// index 1 is NotPrintable here but the menu style everywhere else.
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
			
			// NotPrintable
			attrs[1] = new NotPrintableAttribute();
			
			// MenuStyle
			attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(Offline_MessageFormulas_691475899_324958438_1_MenuItemsList));
			
			// Label
			attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "MessageFormulas", "1c2ffb2c-f8e7-c7df-d906-bf8571a69dc8", "Message formulas", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Page at level 1. The label uses the resource key Administration.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_ManagementPage_693853669_1978406533_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ManagementPage_693853669_1978406533_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Administration", "0c3b28b2-fabe-b2d4-d3fe-9399a0a875d0", "Administration", "Tooling Page #52");
			
			// Like every method in this file, it returns Read access in slot 2. No entry here
			// grants any other access.
			return attrs;
		}
		
		/// <summary>
		/// One of three Totalizer pages built the same way. They differ only in the trailing digit
		/// of the method and item-list type names, the resource key TotalizerX_1, _2 or _3, the
		/// label text and the identifier string.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterPage_697036366_902103066_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterPage_697036366_902103066_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "106d6048-5e55-f117-0804-cc99a7aea4f7", "Totalizer 1", "Page for Totalizer setup menu");
			
			// The item-list type named in slot 3 is referenced with typeof, so renaming that
			// nested type without updating this line stops the file from compiling.
			return attrs;
		}
		
		/// <summary>
		/// The second Totalizer page. Apart from the suffix 2 in its key, text and item-list type,
		/// and its own identifier string, it matches the first.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterPage_697036366_902103066_2_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterPage_697036366_902103066_2_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "106d6048-5e55-f117-0804-cd99a7aea4f7", "Totalizer 2", "Page for Totalizer setup menu");
			
			return attrs;
		}
		
		/// <summary>
		/// The third Totalizer page, which follows the same pattern with suffix 3.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_TotalInventoryCounterPage_697036366_902103066_3_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_TotalInventoryCounterPage_697036366_902103066_3_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "106d6048-5e55-f117-0804-ce99a7aea4f7", "Totalizer 3", "Page for Totalizer setup menu");
			
			// Each Totalizer method returns a separate six-slot array, so the three pages never
			// share attribute instances.
			return attrs;
		}
		
		/// <summary>
		/// A Page at user level 3 with the label Logbook.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_CalibrationHistoryPage_702886861_690891200_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CalibrationHistoryPage_702886861_690891200_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Logbook", "4e5937b3-c6d3-6e9a-aad5-98b4babbb0f0", "Logbook", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Menu-style entry at level 1 whose label key CurrentOutputXY_1 gives the text Current
		/// output 1.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_CurrentOutXExpert_712628691_1527585532_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutXExpert_712628691_1527585532_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1", "22471931-4511-bd37-e90c-ddc9cda19aab", "Current output 1", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// Uses the same resource key SensorAdjustment and the same fallback text as the next
		/// method, but with Menu style, its own identifier string and its own item-list type. The
		/// two entries therefore show the same label yet list different items.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustmentExpert_732696324_1828870972_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustmentExpert_732696324_1828870972_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "613929f4-3343-0f18-0f46-0ad845c1bc15", "Sensor adjustment", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// The Page-style counterpart of the Sensor adjustment menu above. It is at the same level
		/// 1 and points to a separate item-list type.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustmentPage_753900842_176192172_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustmentPage_753900842_176192172_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "eb062622-4947-000a-0b73-c0a8c8d8c606", "Sensor adjustment", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// Shares the resource key DiagnosticsX and the text Diagnostics with the Menu-style
		/// Diagnostics entry further down. This one is a Page with a different identifier string
		/// and a different item list.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_DiagnosticsExpertPage_775692139_2062307054_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagnosticsExpertPage_775692139_2062307054_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "443e3925-2637-d508-a5cb-9fb791bbae00", "Diagnostics", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Page at level 1 with the label Web server, taken from the resource key WebServer.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_CDIEthernetConfig_816274758_399072945_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Page);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CDIEthernetConfig_816274758_399072945_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "WebServer", "9fc5c5b8-c0d6-8fc6-d8f9-b5afa98262e4", "Web server", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Menu-style entry at level 1 with the label HART output.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_HARTOutput_856299787_1342548974_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTOutput_856299787_1342548974_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "HARTOutputX", "dbe5d2d8-efdb-93a7-a9d8-a2740d1b0a48", "HART output", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// The Menu-style Diagnostics entry at level 1. Its item-list type is distinct from the one
		/// used by the Diagnostics page above.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_Diagnostics_862378087_0_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Diagnostics_862378087_0_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticsX", "ea06f8ed-e2a0-4c30-6475-6245645f55a6", "Diagnostics", "no description available");
			
			return attrs;
		}
		
		/// <summary>
		/// A Menu-style entry at level 1 with the label Application. Its layout matches the
		/// six-slot pattern used by all entries here except Message formulas.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Offline_Application_882533553_2144664700_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
			
			// EDDMenu Base
			attrs[0] = new EDDMenuConstraintAttribute();
			
			// UserLevel
			attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
			
			// MenuStyle
			attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			
			// MenuAccess
			attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			
			// MenuValueList
			attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Application_882533553_2144664700_1_MenuItemsList));
			
			// Label
			attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Application", "9ae9d6ea-0708-b595-97d9-9686a834225e", "Application", "no description available");
			
			// Returns the completed array with all six slots filled.
			return attrs;
		}
	}
}
#pragma warning restore
