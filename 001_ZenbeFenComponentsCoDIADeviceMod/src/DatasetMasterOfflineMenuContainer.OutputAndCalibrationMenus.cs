/*
 * Builds the attribute arrays that describe offline EDD menus for this device model, one private
 * static factory per menu. Each factory allocates a fixed-length array, fills every slot in order,
 * and returns a new array on each call, so no state is shared between calls or callers. Every
 * array holds a menu constraint marker, a menu style, an access mode, the type naming the menu's
 * item list, a localized label, and a user-level validity entry. The formulas menu is the only one
 * that also carries a not-printable marker, which gives it seven slots instead of six.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	using System;
	using System.Runtime.CompilerServices;
	using CoDIA.Services;
	using CoDIA.BasicDataTypes;
	using CoDIA.Extension.EDDDataTypes;
	using CoDIA.Extension.Interfaces;
	using CoDIA.Extension.Frameworks.EDDDataObjects;
	using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
	using CoDIA.Extension.Frameworks.DataObjects.Attributes;
	using CoDIA.Extension.Frameworks.DataObjects.Framework;
	using CoDIA.Extension.DataTypes;
	using CoDIA.Extension.Frameworks.DataObjects.Framework.ProtocolSpecific;
	using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
	using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
	using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ProtocolSpecific;
	using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.ProtocolSpecific.HART;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Framework;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.MessageMapping;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.MessageMapping.MultiFrameData;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.MessageMapping.Utility;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.MessageMapping.ValueConverters;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.MessageMapping.ValueDecorators;
	using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.ParseHelper;

	public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
	{
		#region Menu Attribute Builder Methods

		/// <summary>
		/// Produces the six attributes for the heartbeat base settings menu, a MenuItems-style
		/// menu. Its user-level entry passes 2 where most sibling factories pass 1, so it must not
		/// be copied blindly when a new menu is added next to it.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs()
		{
			// The array length has to equal the number of assignments below: adding an attribute
			// without growing it throws IndexOutOfRangeException, and growing it without filling
			// the new slot returns a null entry.
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			// The value list points at a nested type named after this factory plus a MenuItemsList
			// suffix, so renaming the factory means renaming that type and this typeof in step.
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1_MenuItemsList));
			// The label arguments are a resource set, a resource key, an identifier string, the
			// default text and a description; every label in this group uses the same resource set
			// name.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","HeartbeatBaseSettings","48daafb9-abdc-a7f8-f42e-1ad0fb04ed34","Heartbeat base settings","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(2,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the user-specific units menu, which is a MethodInvocation-style menu rather than
		/// a page of items; user-level argument is 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_ArbitraryUnits_358753815_1012299316_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_ArbitraryUnits_358753815_1012299316_1_MenuItemsList));
			// The resource key here differs from the factory's name, so look up labels by the key
			// argument, not by the method name.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","UserSpecificUnits","1613332a-5064-c9d9-eae3-9a769a8d80db","User-specific units","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the output values menu as a MethodInvocation-style entry with Online access and
		/// user-level argument 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_OutputValues_359665482_1854475706_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_OutputValues_359665482_1854475706_1_MenuItemsList));
			// The key is the singular OutputValue while the default text is plural, so a search by
			// either one alone will not find both.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","OutputValue","abb5e1cc-1207-d0d4-aabf-8f8fb2a02471","Output values","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the empty pipe detection page as a MenuItems-style menu; it shares its resource
		/// key with the selection menu further down but has its own identifier string and its own
		/// style.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetPage_373016845_154751816_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EmptyPipeDetPage_373016845_154751816_1_MenuItemsList));
			// Same key and default text as the MethodInvocation selection menu below; the two
			// labels are told apart only by their identifier strings, so keep both when editing
			// either.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","EmptyPipeDetection","f1382f0b-165b-162c-d60d-d7949ba58cb9","Empty pipe detection","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the current output selection menu in MenuItems style with user-level argument 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutputXSelection_399067624_1722825862_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CurrentOutputXSelection_399067624_1722825862_1_MenuItemsList));
			// The resource key carries an XY suffix while the default text is just the plain
			// output name.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","CurrentOutputXY","577e3526-471f-0a21-002f-0bddf9c4a809","Current output","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the web server menu as a MethodInvocation-style entry; the factory name and the
		/// label key differ, so the label key is the one to use when searching the resources.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_CDIEthernetConfig_399072945_1342548974_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CDIEthernetConfig_399072945_1342548974_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","WebServer","14c3c7b7-c5d8-64ce-cafc-c49d9c7c6dd2","Web server","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the diagnostic handling menu in MethodInvocation style; as with its neighbours,
		/// its factory name and label key do not match.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EventHandling_414131171_1354255253_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EventHandling_414131171_1354255253_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","DiagnosticHandling","ef242f3e-4667-bcce-d2d1-9f8ea78a6acf","Diagnostic handling","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the low flow cut off page in MenuItems style with user-level argument 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_LowFlowCutoffPage_437986299_956782817_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_LowFlowCutoffPage_437986299_956782817_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","LowFlowCutoff","2248fc25-ccd3-b2b2-c40a-a6bdd1b73ddc","Low flow cut off","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the first simulation page in MenuItems style; its key ends in X_1, and the same
		/// suffix pattern appears on the display page key.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_SimulationPage1_455046690_396879129_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SimulationPage1_455046690_396879129_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","SimulationX_1","0100bcb9-f4d0-b7d4-dfce-b99a9fa29ac0","Simulation 1","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the formulas menu, the only factory in this group with seven attributes and
		/// user-level argument 4.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulas_474537245_324958438_1_Attrs()
		{
			// Seven slots because a not-printable marker is added; every later attribute sits one
			// index higher than in the six-slot factories.
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[7];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			// This marker is inserted at index 1, so code or edits that assume the style is always
			// at index 1 would be wrong for this menu.
			attrBuilder[1] = new NotPrintableAttribute();
			attrBuilder[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[4] = new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulas_474537245_324958438_1_MenuItemsList));
			attrBuilder[5] = new ConstantLabelAttribute("DeviceModelResources","Formulas","80d0f2c4-0c0c-bbe8-d0c5-9e243926256d","Formulas","no description available");
			// The user-level argument here is 4, the highest in this group, compared with 1 in
			// most factories and 2 for the heartbeat settings menu.
			attrBuilder[6] = new UserLevelValidityAttribute(4,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the settings page under the pulse/frequency/switch output, a MenuItems-style menu
		/// with user-level argument 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_PFSOutputPageExpert_476010285_1292735780_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_PFSOutputPageExpert_476010285_1292735780_1_MenuItemsList));
			// The generic key Settings is used as the label key, so changing this resource entry
			// would also change any other menu label that reads the same key.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","Settings","1546c8bc-aac3-8b9d-7a09-bcbac0cb96d9","Settings","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the pulse/frequency/switch output selection menu in MenuItems style with Online
		/// access.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_PFSOutputSelection_479315506_312763988_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_PFSOutputSelection_479315506_312763988_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","PulseFrequencySwitchOutput","94ba3227-1744-e43c-228f-323bfcfde741","Pulse/frequency/switch output","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the first display page in MenuItems style; its label is the only one here whose
		/// description is not the placeholder text.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Display_1_559235389_1202910706_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Display_1_559235389_1202910706_1_MenuItemsList));
			// The last label argument is a real description string, while the other factories pass
			// the same placeholder for it.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","DisplayX_1","ac0cf3b2-f2bf-9888-969b-2a1434332590","Display 1","Tooling Page #28.1");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the HART output page in MenuItems style with user-level argument 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTOutputOutputPage_563333717_1490216632_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTOutputOutputPage_563333717_1490216632_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","HARTOutputX","23463b2c-4206-98aa-a8d8-cc80779b8cc2","HART output","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the empty pipe detection selection entry in MethodInvocation style, paired with
		/// the MenuItems page above that carries the same label key and default text.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetectionSelection_563428578_1121424190_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EmptyPipeDetectionSelection_563428578_1121424190_1_MenuItemsList));
			// Same resource key as the MenuItems page above, with a different identifier string,
			// so the two menus display the same default text.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","EmptyPipeDetection","61bebabb-4b75-3ae6-0348-f8cc07fbee47","Empty pipe detection","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the HART configuration menu as a MethodInvocation-style entry whose label key is
		/// the generic Configuration.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTConfig_571315688_856299787_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTConfig_571315688_856299787_1_MenuItemsList));
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","Configuration","b907f5e0-f7f3-9aa7-9cd7-9b907a1a0a67","Configuration","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the calibration menu as a MethodInvocation-style entry; this group holds seven
		/// such entries and eleven MenuItems ones.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Calibration_588563044_1828870972_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MethodInvocation);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Calibration_588563044_1828870972_1_MenuItemsList));
			// Key and default text are both Calibration; the identifier string is what tells this
			// label apart from any other use of the same key.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","Calibration","abe9d8db-0305-aea3-9ed7-9a8a9a2c215e","Calibration","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		/// <summary>
		/// Builds the sensor adjustment page in MenuItems style; like every factory here, its
		/// access is Online and its user-level entry reads the same local user-level member as all
		/// the others.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustmentExpertPage_593382011_732696324_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attrBuilder = new DataObjectDecoratorAttributeBase[6];

			attrBuilder[0] = new EDDMenuConstraintAttribute();
			attrBuilder[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuItems);
			attrBuilder[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Online);
			attrBuilder[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustmentExpertPage_593382011_732696324_1_MenuItemsList));
			// The last slot, built next, is the user-level validity entry; in every factory in
			// this group it comes last and shares that member, and only its number changes between
			// menus.
			attrBuilder[4] = new ConstantLabelAttribute("DeviceModelResources","SensorAdjustment","41205556-7172-d905-074b-1ae21206f97a","Sensor adjustment","no description available");
			attrBuilder[5] = new UserLevelValidityAttribute(1,_String_Parameters_LocalUserLevel);

			return attrBuilder;
		}

		#endregion
	}
}
