/*
 * Builds the decorator attribute arrays for menu entries under the Online menu. Each static method
 * allocates an array sized to exactly the attributes it sets. It fills the slots in a fixed order:
 * constraint marker, optional extras, style, access mode, item-list type, label and user level. It
 * returns a fresh array on every call. All of them pass the class's shared
 * _String_Parameters_LocalUserLevel field to the user-level attribute, so that field must be set
 * before any builder runs, or each array will carry whatever value it holds at that moment.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B {
    public partial class DatasetMasterOnlineMenuContainer : HARTOnlineDeviceModelBase {

		#region Menu Decorators

		/// <summary>
		/// UniversalFiller_Coating
		/// 
		/// Coating
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_CoatingPropertiesPage_161936126_1635201968_1_Attrs() {
			// The array length must equal the highest slot filled plus one: this builder fills
			// slots 0 through 6, so 7. Adding an attribute without growing the size throws
			// IndexOutOfRangeException, and growing the size without filling the new slot leaves a
			// null entry in the returned array.
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[7];
			// Every builder here puts EDDMenuConstraintAttribute in slot 0 and
			// UserLevelValidityAttribute in the last slot, so the slot order stays the same across
			// menus.
			myList[0] = new EDDMenuConstraintAttribute();
			// Only this builder and the Predefined one add NotPrintableAttribute. That is one
			// reason they need seven slots, and it moves style, access, item list and label one
			// slot later than in the six-slot builders.
			myList[1] = new NotPrintableAttribute();
			myList[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			// typeof ties the menu to its item-list type at compile time, so renaming or removing
			// that type breaks the build instead of failing at run time.
			myList[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_CoatingPropertiesPage_161936126_1635201968_1_MenuItemsList));
			// The second argument is the same name the summary gives, and the fourth is the
			// visible text. They differ here (UniversalFiller_Coating against Coating), so
			// changing one does not change the other.
			myList[5] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Coating", "6f1a2219-2c40-0909-0c3e-f63734373347", "Coating", "no description available");
			// User level 4 is used only here and in the Predefined builder. Each builder reads the
			// shared field at call time and does not copy it into a constant.
			myList[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);

			// A new array is built on each call, so no two menus or calls share one array
			// instance.
			return myList;
		}

		/// <summary>
		/// DisplayOperationPage
		/// 
		/// Operation
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DisplayOperationPage_169684237_1654082446_1_Attrs() {
			// Six slots suffice because this menu has no NotPrintableAttribute: constraint, style,
			// access, item list, label and user level fill indices 0 to 5.
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DisplayOperationPage_169684237_1654082446_1_MenuItemsList));
			// The key OperationX is not the summary name DisplayOperationPage; only the arguments
			// passed here shape the label, not the method or summary name.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "OperationX", "0226feda-c0d8-8ca9-c9ac-d9d6d5aa9de6", "Operation", "no description available");
			// Level 1 is the most common value, used by eleven of the seventeen builders in this
			// file.
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// SpecialFormulas
		/// 
		/// Predefined
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_SpecialFormulas_173873252_324958438_1_Attrs() {
			// This builder has the same seven-slot layout as the Coating builder, including
			// NotPrintableAttribute at slot 1 and user level 4. If one layout changes, the other
			// must change with it for the two menus to stay alike.
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[7];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new NotPrintableAttribute();
			myList[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_SpecialFormulas_173873252_324958438_1_MenuItemsList));
			// Key and display text are both Predefined here, while the summary and method name
			// call the entry SpecialFormulas.
			myList[5] = new ConstantLabelAttribute("DeviceModelResources", "Predefined", "87bae2ed-1502-b4dc-c1b8-af958e1c306e", "Predefined", "no description available");
			myList[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// SensorAdjustment
		/// 
		/// Sensor adjustment
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustment_176192172_1645818079_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			// Eight builders choose Dialog style: sensor adjustment, event logbook, verification,
			// sensor module, display, device information, testpoints and totalizer handling. The
			// other nine use Menu.
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			// All seventeen builders pass ReadWriteRead, so the access mode does not set these
			// menus apart from one another.
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustment_176192172_1645818079_1_MenuItemsList));
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "1f1b234b-75f0-b9e0-e3ea-a77c998cb6b3", "Sensor adjustment", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// EventLogBookExpert
		/// 
		/// Event logbook
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_EventLogBookExpert_178815115_2062307054_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_EventLogBookExpert_178815115_2062307054_1_MenuItemsList));
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "EventLogbook", "18f423cf-cda9-c6b9-d7e5-f7cf7a9180d1", "Event logbook", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// DiagConfigSensorPage
		/// 
		/// Sensor
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DiagConfigSensorPage_179405395_672244097_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DiagConfigSensorPage_179405395_672244097_1_MenuItemsList));
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "Sensor", "a6aeacb7-c2d7-99d2-c1c2-d7d2c9923c73", "Sensor", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// HeartbeatPerformVerificationExpert
		/// 
		/// Performing verification 
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HeartbeatPerformVerificationExpert_190471456_129948740_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatPerformVerificationExpert_190471456_129948740_1_MenuItemsList));
			// The display text keeps its trailing space, just as the summary shows it; trimming it
			// would change the string handed to the label.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "VerificationPerforming", "74a2529e-b0a1-9cbe-aeac-b29afdeb1039", "Performing verification ", "no description available");
			// Level 2 is shared only with the Min/max values builder.
			myList[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// ModuleSensor
		/// 
		/// Sensor module
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_ModuleSensor_198074752_2062307054_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ModuleSensor_198074752_2062307054_1_MenuItemsList));
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "ModuleSensor", "d2cef304-15fb-8687-97b6-b49aac1a3155", "Sensor module", "no description available");
			// Level 3 is shared only with the Testpoints builder.
			myList[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// DisplayExpert
		/// 
		/// Display
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DisplayExpert_203433788_1354255253_1_Attrs() {
			// The seventh slot here comes from a DependencyAttribute, not from
			// NotPrintableAttribute, which this builder does not add.
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[7];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			// This is the only builder that uses DynamicEDDMenuValueListAttribute instead of the
			// constant variant. Besides the item-list type, it takes two bool arrays of two
			// entries each, all false here; both arrays keep the same length.
			myList[3] = new DynamicEDDMenuValueListAttribute(typeof(Online_DisplayExpert_203433788_1354255253_1_MenuItemsList), new bool[] {false, false }, new bool[] {false, false });
			// The dependency names the _GlobalDep companion type and the parameter path
			// Parameters.MDI_ModuleAvailable_4. The path is a plain string, so a renamed parameter
			// is not caught at compile time and must be updated here by hand.
			myList[4] = new DependencyAttribute(typeof(Online_DisplayExpert_203433788_1354255253_1_MenuItemsList_GlobalDep), new string[] {"Parameters.MDI_ModuleAvailable_4"});
			// Key DisplayX and text Display follow the same pattern as OperationX, where the key
			// adds a trailing X to the visible text.
			myList[5] = new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "86eac5fe-1315-ba96-a89a-3c3c331f2a7c", "Display", "no description available");
			myList[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// SimulationExpertPage1
		/// 
		/// Simulation 1
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_SimulationExpertPage1_214148137_1119281749_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationExpertPage1_214148137_1119281749_1_MenuItemsList));
			// Key SimulationX_1 carries the page number in the key, and the summary number matches
			// it (Simulation 1).
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "SimulationX_1", "1d1d2816-3631-bcaa-a9cb-bcd4d590c3d4", "Simulation 1", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// SimulationPage3
		/// 
		/// Simulation 3
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_SimulationPage3_232086691_396879129_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationPage3_232086691_396879129_1_MenuItemsList));
			// This label and the Min/max values label are the only two whose final argument is not
			// "no description available".
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "SimulationX_3", "a9bbded3-f705-c9a3-bcc3-aaa9a97990a6", "Simulation 3", "Tooling Page #103.1");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// DeviceInfoExpert
		/// 
		/// Device information
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DeviceInfoExpert_233893268_2062307054_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DeviceInfoExpert_233893268_2062307054_1_MenuItemsList));
			// Key DeviceInformationX and summary name DeviceInfoExpert differ; the label takes
			// only the key and text passed here.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX", "210b2a13-7453-12ec-d9cf-9b869b799eb9", "Device information", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// EventHandlingPage
		/// 
		/// Diagnostic handling
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_EventHandlingPage_234410917_414131171_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_EventHandlingPage_234410917_414131171_1_MenuItemsList));
			// The key DiagnosticHandling matches the visible text with spaces removed, unlike the
			// summary name EventHandlingPage.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticHandling", "0f171937-644a-10c6-cae1-e3a3a18f73aa", "Diagnostic handling", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// TestPoints
		/// 
		/// Testpoints
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TestPoints_235662438_1828870972_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TestPoints_235662438_1828870972_1_MenuItemsList));
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "Testpoints", "e1faf800-cdd1-8fb0-a754-34433900658b", "Testpoints", "no description available");
			// User level 3 on a Dialog-style menu matches the sensor module builder in both style
			// and level.
			myList[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// Operation
		/// 
		/// Totalizer handling
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Operation_241654728_1654082446_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Operation_241654728_1654082446_1_MenuItemsList));
			// The summary name Operation and the label key TotalizerHandling do not match; only
			// the key and text passed here determine the label.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerHandling", "f1e2dcca-ddca-957c-95b8-a79c9facc6a6", "Totalizer handling", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// MediumTemperaturePage
		/// 
		/// Temperature
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_MediumTemperaturePage_253804039_1410721913_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MediumTemperaturePage_253804039_1410721913_1_MenuItemsList));
			// Key and display text are both Temperature; the method name MediumTemperaturePage
			// plays no part in the label.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "Temperature", "0926273f-37c2-9caa-a1da-a8c1cbc8c8c5", "Temperature", "no description available");
			myList[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);

			return myList;
		}

		/// <summary>
		/// MinMaxValuesPage
		/// 
		/// Min/max values
		/// 
		/// Menu Location: 0.Online
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_MinMaxValuesPage_255775407_882679735_1_Attrs() {
			DataObjectDecoratorAttributeBase[] myList = new DataObjectDecoratorAttributeBase[6];
			myList[0] = new EDDMenuConstraintAttribute();
			myList[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Menu);
			myList[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.ReadWriteRead);
			myList[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MinMaxValuesPage_255775407_882679735_1_MenuItemsList));
			// The final argument differs from the placeholder text used by most builders, as in
			// the Simulation 3 label.
			myList[4] = new ConstantLabelAttribute("DeviceModelResources", "MinMaxValuesX", "feb2bbf4-ede9-beb8-c2ed-969e798aabd0", "Min/max values", "Tooling Page #101.1");
			// Level 2 pairs this menu with the verification builder; no other builder here uses
			// that value.
			myList[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);

			return myList;
		}
		#endregion
    }
}
