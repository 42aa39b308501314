/*
 * Builds the fixed set of decorator attributes that describes each offline menu of this HART
 * device model. Every set holds a menu constraint marker, a display style, read access, the type
 * that lists the menu's items, a resource-based label and a user-level validity rule. Each private
 * static method allocates and fills a fresh array in a set index order, so no call shares an array
 * with another. The only state the methods share is the _String_Parameters_LocalUserLevel member
 * passed to every validity attribute. The formulas menu alone differs in shape: it adds a
 * not-printable marker and so needs seven slots.
 */
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.EDDDataTypes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetSessionOfflineMenuContainer : HARTOfflineSessionBase 
    {
		/// <summary>
		/// Describes the heartbeat base settings menu as a list view with Read access; it is the
		/// only menu here whose validity attribute gets level 2.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1_Attrs()
		{
			// The array length must equal the number of slots filled below: six here, so adding a
			// seventh attribute without enlarging the array makes that assignment throw
			// IndexOutOfRangeException.
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			// The constraint marker sits at index 0 in every method here, and the rest follow in
			// the same order: style, access, items list, label, validity.
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			// The menu's contents are named by type, not by instance; each attribute method and
			// its items list type share the same name stem, so renaming one means renaming the
			// other.
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_HeartbeatBaseSettingsExpert_351126796_1768281044_1_MenuItemsList));
			// In order, the label strings are the resource set, a key, an identifier, the readable
			// caption and a description. Across these menus, only the key, identifier and caption
			// usually vary.
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"HeartbeatBaseSettings", "48daafb9-abdc-a7f8-f42e-1ad0fb04ed34", 
				"Heartbeat base settings", "no description available");
			// The first argument is the level for this menu. It is paired with the shared
			// _String_Parameters_LocalUserLevel member, and most menus in this file pass 1.
			attributes[5] = new UserLevelValidityAttribute(
				2, _String_Parameters_LocalUserLevel);
			
			// Because each call returns a newly built array, a caller that changes its copy does
			// not affect later calls.
			return attributes;
		}

		/// <summary>
		/// Describes the user-specific units menu. Unlike the list-view pages, it uses the Commit
		/// style, with Read access and level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_ArbitraryUnits_358753815_1012299316_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_ArbitraryUnits_358753815_1012299316_1_MenuItemsList));
			// The label key UserSpecificUnits differs from the method's ArbitraryUnits stem, so a
			// search for the caption's resource should use the key.
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"UserSpecificUnits", "1613332a-5064-c9d9-eae3-9a769a8d80db", 
				"User-specific units", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Describes the output values menu with the Commit style, Read access and level 1; its
		/// label key is the singular OutputValue.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_OutputValues_359665482_1854475706_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_OutputValues_359665482_1854475706_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"OutputValue", "abb5e1cc-1207-d0d4-aabf-8f8fb2a02471", 
				"Output values", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view page for empty pipe detection at level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetPage_373016845_154751816_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_EmptyPipeDetPage_373016845_154751816_1_MenuItemsList));
			// This label uses the same key and caption as the empty pipe detection selection menu
			// further down, but a different identifier string, so an edit to one should be checked
			// against the other.
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"EmptyPipeDetection", "f1382f0b-165b-162c-d60d-d7949ba58cb9", 
				"Empty pipe detection", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view current output menu at level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_CurrentOutputXSelection_399067624_1722825862_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_CurrentOutputXSelection_399067624_1722825862_1_MenuItemsList));
			// The key is CurrentOutputXY, while the caption reads only "Current output".
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"CurrentOutputXY", "577e3526-471f-0a21-002f-0bddf9c4a809", 
				"Current output", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Describes the web server menu, whose items come from the Ethernet configuration list
		/// type; it uses the Commit style and level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_CDIEthernetConfig_399072945_1342548974_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_CDIEthernetConfig_399072945_1342548974_1_MenuItemsList));
			// The label key WebServer does not match the method's name stem, so the two can't be
			// matched by name alone.
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"WebServer", "14c3c7b7-c5d8-64ce-cafc-c49d9c7c6dd2", 
				"Web server", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Describes the diagnostic handling menu backed by the event handling items list, with the
		/// Commit style, Read access and level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EventHandling_414131171_1354255253_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_EventHandling_414131171_1354255253_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"DiagnosticHandling", "ef242f3e-4667-bcce-d2d1-9f8ea78a6acf", 
				"Diagnostic handling", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view page for the low flow cut off settings, with Read access and level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_LowFlowCutoffPage_437986299_956782817_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_LowFlowCutoffPage_437986299_956782817_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"LowFlowCutoff", "2248fc25-ccd3-b2b2-c40a-a6bdd1b73ddc", 
				"Low flow cut off", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view page for the first simulation menu at level 1. The label key SimulationX_1 and
		/// caption "Simulation 1" follow the numbered pattern also used by the display menu.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_SimulationPage1_455046690_396879129_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_SimulationPage1_455046690_396879129_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"SimulationX_1", "0100bcb9-f4d0-b7d4-dfce-b99a9fa29ac0", 
				"Simulation 1", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// The only seven-slot array here. NotPrintableAttribute takes index 1, which moves style,
		/// access, items list, label and validity to indexes 2 through 6. Its validity level of 4
		/// is also the highest in this file.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulas_474537245_324958438_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			// Placing the marker at index 1 keeps the constraint attribute first, as in every
			// other method, while the remaining attributes shift by one.
			attributes[1] = new NotPrintableAttribute();
			attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[4] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_PlantFormulas_474537245_324958438_1_MenuItemsList));
			attributes[5] = new ConstantLabelAttribute("DeviceModelResources", 
				"Formulas", "80d0f2c4-0c0c-bbe8-d0c5-9e243926256d", 
				"Formulas", "no description available");
			// Level 4 here, compared with 1 or 2 in the other menus.
			attributes[6] = new UserLevelValidityAttribute(
				4, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Settings page for the pulse/frequency/switch output as a list view at level 1. Its
		/// caption and key are the generic "Settings", so only the items list type and identifier
		/// tie it to this output.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_PFSOutputPageExpert_476010285_1292735780_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_PFSOutputPageExpert_476010285_1292735780_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"Settings", "1546c8bc-aac3-8b9d-7a09-bcbac0cb96d9", 
				"Settings", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view selection menu for the pulse/frequency/switch output at level 1, with the
		/// caption spelled out in full.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_PFSOutputSelection_479315506_312763988_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_PFSOutputSelection_479315506_312763988_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"PulseFrequencySwitchOutput", "94ba3227-1744-e43c-228f-323bfcfde741", 
				"Pulse/frequency/switch output", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view page for the first display at level 1. This is the only label here whose
		/// description is not the "no description available" placeholder.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Display_1_559235389_1202910706_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_Display_1_559235389_1202910706_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"DisplayX_1", "ac0cf3b2-f2bf-9888-969b-2a1434332590", 
				"Display 1", "Tooling Page #28.1");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view page for the HART output at level 1; the label key HARTOutputX keeps the X
		/// suffix that other numbered keys also use.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTOutputOutputPage_563333717_1490216632_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_HARTOutputOutputPage_563333717_1490216632_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"HARTOutputX", "23463b2c-4206-98aa-a8d8-cc80779b8cc2", 
				"HART output", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Commit-style selection menu for empty pipe detection at level 1. It shares its label key
		/// and caption with the list-view page above, so the identifier string is what
		/// distinguishes the two labels.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetectionSelection_563428578_1121424190_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_EmptyPipeDetectionSelection_563428578_1121424190_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"EmptyPipeDetection", "61bebabb-4b75-3ae6-0348-f8cc07fbee47", 
				"Empty pipe detection", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Describes the HART configuration menu with the Commit style at level 1. Its caption is
		/// the generic "Configuration", so the items list type is what links it to HART.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_HARTConfig_571315688_856299787_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_HARTConfig_571315688_856299787_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"Configuration", "b907f5e0-f7f3-9aa7-9cd7-9b907a1a0a67", 
				"Configuration", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// Describes the calibration menu with the Commit style, Read access and level 1; its key
		/// and caption are both "Calibration".
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_Calibration_588563044_1828870972_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Commit);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_Calibration_588563044_1828870972_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"Calibration", "abe9d8db-0305-aea3-9ed7-9a8a9a2c215e", 
				"Calibration", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

		/// <summary>
		/// List-view page for sensor adjustment at level 1. Its key SensorAdjustment drops the
		/// Expert part of the method's name stem, as the heartbeat settings label also does.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustmentExpertPage_593382011_732696324_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
		
			attributes[0] = new EDDMenuConstraintAttribute();
			attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.ListView);
			attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Read);
			attributes[3] = new ConstantEDDMenuValueListAttribute(
				typeof(Offline_SensorAdjustmentExpertPage_593382011_732696324_1_MenuItemsList));
			attributes[4] = new ConstantLabelAttribute("DeviceModelResources", 
				"SensorAdjustment", "41205556-7172-d905-074b-1ae21206f97a", 
				"Sensor adjustment", "no description available");
			attributes[5] = new UserLevelValidityAttribute(
				1, _String_Parameters_LocalUserLevel);
			
			return attributes;
		}

    }
}
