/*
 * Builds a fixed array of decorator attributes for each offline menu of the device model,
 * describing how that menu is styled, accessed, filled, labelled and gated by user level. Every
 * builder is private and static. Each one allocates an array sized to exactly the attributes it
 * fills and returns it without touching instance state. All of them put an
 * EDDMenuConstraintAttribute first, pass write access, name a nested menu-items list type, supply
 * a localized label and end with a user-level check tied to _String_Parameters_LocalUserLevel.
 * Menus whose item list is dynamic also carry a DependencyAttribute naming the parameter path that
 * the list depends on.
 */
using System.Xml.XPath;
using System.IO.Compression;
using System.Xml.Serialization;

using CoDIA.Frameworks.UI.Graphics; 
using CoDIA.Extension.EDDDataTypes; 
using CoDIA.Extension.Interfaces; 
using CoDIA.Extension.Frameworks.EDDDataObjects; 
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes; 
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints; 
using CoDIA.Extension.Frameworks.DataObjects; 
using CoDIA.Extension.Frameworks.DataObjects.Attributes; 
using CoDIA.Extension.Frameworks.DataObjects.Framework; 
using CoDIA.Extension.Frameworks.DataObjects.PropertyGrid; 
using CoDIA.Extension.Frameworks.DataObjects.Attributes.PropertyGrid; 
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies; 
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules;
using CoDIA.Extension.Frameworks.DataObjects.Framework.UI.DOC;
using CoDIA.Extension.Frameworks.DataObjects.Framework.UI.COM;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART; 

using CoDIA.Services; 

using CoDIA.Infrastructure; 




namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetMasterOfflineMenuContainer : HARTOfflineDeviceModelBase
	{
		
                /// <summary>
                /// Empty pipe detection menu, using style MenuWithDependenciesAndAction rather than
                /// MenuParent, with its items fixed by a constant value list.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_EmptyPipeDetection_154751816_1142674156_1_Attrs()
                {
                    // The array length must equal the number of slots filled below. Adding an
                    // attribute without raising 6 throws IndexOutOfRangeException at
                    // attributes[6], and raising it without filling the new slot leaves a null
                    // entry in the returned array.
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    // Index 0 holds EDDMenuConstraintAttribute in every builder. The remaining
                    // slots keep one order: optional NotPrintable, style, access, value list,
                    // optional dependency, label, user level.
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    // Every builder in this class passes EnumMenuMethodAccess.Write in the slot
                    // right after the style.
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EmptyPipeDetection_154751816_1142674156_1_MenuItemsList));
                    // ConstantLabelAttribute arguments run resource set, resource key, identifier,
                    // fallback text and description. The key (EmptyPipeDetection) and the fallback
                    // text need not match, as later menus show.
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"EmptyPipeDetection", @"fb2a0c13-1429-f910-315a-3ec4e3d874d8", @"Empty pipe detection", @"no description available");
                    // The last slot always holds the user-level check; here level 1 is passed with
                    // the shared _String_Parameters_LocalUserLevel member that all builders in
                    // this class use.
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Coating menu. Unlike the six-slot builders, it inserts NotPrintableAttribute at
                /// index 1, so style, access, value list, label and level each shift one slot down
                /// and the array grows to 7.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_CoatingPropertiesPage_161936126_1635201968_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new NotPrintableAttribute();
                    attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[4] = new ConstantEDDMenuValueListAttribute(typeof(Offline_CoatingPropertiesPage_161936126_1635201968_1_MenuItemsList));
                    attributes[5] = new ConstantLabelAttribute(@"DeviceModelResources", @"UniversalFiller_Coating", @"a3a28218-3816-eb10-1f36-0915eb30257e", @"Coating", @"no description available");
                    // Level 4 here, as in the other NotPrintable menus (predefined formulas and
                    // formulas), against level 1 for most menus.
                    attributes[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Operation page, a MenuParent with a constant item list. Its label key is
                /// OperationX while the fallback text is "Operation", so a search of resources by
                /// the displayed text alone will not find the key.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_DisplayOperationPage_169684237_1654082446_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DisplayOperationPage_169684237_1654082446_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"OperationX", @"0e421524-15d7-80a8-a2d6-c683cecfc6f1", @"Operation", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Predefined formulas menu, using the same seven-slot NotPrintable layout and
                /// level 4 as the coating menu; its label key Predefined gives the fallback text
                /// "Predefined".
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_SpecialFormulas_173873252_324958438_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new NotPrintableAttribute();
                    attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[4] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SpecialFormulas_173873252_324958438_1_MenuItemsList));
                    attributes[5] = new ConstantLabelAttribute(@"DeviceModelResources", @"Predefined", @"a0c99ab8-f8ea-d4d1-ca0a-be8fa48e7f63", @"Predefined", @"no description available");
                    attributes[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Sensor adjustment menu, with the same six-slot layout as empty pipe detection:
                /// style MenuWithDependenciesAndAction, constant list and level 1.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_SensorAdjustment_176192172_1645818079_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SensorAdjustment_176192172_1645818079_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"SensorAdjustment", @"270f3219-3948-35c0-cf0e-e0c19c758ad3", @"Sensor adjustment", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Sensor page, a MenuParent at level 1 whose items come from its own nested list
                /// type.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_DiagConfigSensorPage_179405395_672244097_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagConfigSensorPage_179405395_672244097_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"Sensor", @"acceb9ac-c2b4-82a7-af00-be99cccbbad9", @"Sensor", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Display menu, one of two builders here with a dynamic item list. It allocates
                /// seven slots because the DynamicEDDMenuValueListAttribute at index 3 is paired
                /// with a DependencyAttribute at index 4.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_DisplayExpert_203433788_1354255253_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    // Two bool arrays are passed alongside the item list type. Here each holds two
                    // false entries, while the pulse/frequency/switch output builder passes
                    // one-entry arrays.
                    attributes[3] = new DynamicEDDMenuValueListAttribute(typeof(Offline_DisplayExpert_203433788_1354255253_1_MenuItemsList),new bool[]{false, false},new bool[]{false, false});
                    // The dependency names a nested GlobalDep type and the parameter path
                    // "Parameters.MDI_ModuleAvailable_4". The path is a plain string, so renaming
                    // that parameter elsewhere produces no compile error here, while the typeof
                    // reference does.
                    attributes[4] = new DependencyAttribute(typeof(Offline_DisplayExpert_203433788_1354255253_1_MenuItemsList_GlobalDep), "Parameters.MDI_ModuleAvailable_4");
                    attributes[5] = new ConstantLabelAttribute(@"DeviceModelResources", @"DisplayX", @"9ad799e8-dbfb-d2e4-d0c3-a57131352466", @"Display", @"no description available");
                    attributes[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Simulation 3 page, a MenuParent at level 1. Its description argument is "Tooling
                /// Page #103.1" instead of "no description available", the same text the Simulation
                /// 2 builder uses.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_SimulationPage3_232086691_396879129_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SimulationPage3_232086691_396879129_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"SimulationX_3", @"0102bcb9-f4d0-b7d4-dfd0-b99a9fa29ac0", @"Simulation 3", @"Tooling Page #103.1");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Device information menu, with six slots, style MenuWithDependenciesAndAction, a
                /// constant item list and level 1.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_DeviceInfoExpert_233893268_2062307054_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DeviceInfoExpert_233893268_2062307054_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"DeviceInformationX", @"0f153409-4010-3423-281a-d6a6907f8cc0", @"Device information", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Diagnostic handling page. The builder's name says event handling, but the label
                /// it supplies has key DiagnosticHandling and fallback text "Diagnostic handling".
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_EventHandlingPage_234410917_414131171_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_EventHandlingPage_234410917_414131171_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"DiagnosticHandling", @"e3062215-2f34-241a-26f3-c7b8d89c92d6", @"Diagnostic handling", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Although named Operation, this builder labels its menu "Totalizer handling"
                /// through key TotalizerHandling; the caption comes from the label attribute, not
                /// the method name. It uses MenuWithDependenciesAndAction, whereas the display
                /// operation builder above, labelled "Operation", is a MenuParent.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_Operation_241654728_1654082446_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_Operation_241654728_1654082446_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"TotalizerHandling", @"370205e0-f2c7-9d9a-aba9-928f9c9590f3", @"Totalizer handling", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// HART information menu, labelled by key InformationX with fallback "Information",
                /// with six slots, style MenuWithDependenciesAndAction and level 1.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_HARTInfo_257645326_856299787_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_HARTInfo_257645326_856299787_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"InformationX", @"dbfe03dd-c0d6-8ca1-acc2-30200c411c7c", @"Information", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Inventory counter page, the only builder here that passes level 3 to the
                /// user-level check. Otherwise it matches the six-slot MenuParent layout.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_InventoryCounterPage_310972542_1963813280_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_InventoryCounterPage_310972542_1963813280_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"InventoryCounter", @"21413c37-e53d-0b0f-262c-3d82d1e3ae01", @"Inventory counter", @"no description available");
                    // Level 3 sits between the level 1 of most menus and the level 4 of the
                    // NotPrintable menus; the shared _String_Parameters_LocalUserLevel argument is
                    // the same as everywhere else.
                    attributes[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Pulse/frequency/switch output 1 menu, the second dynamic-list builder. It has
                /// seven slots, one-entry bool arrays and a dependency on the parameter path
                /// "Parameters.PulseFrequencyState_ActInstance".
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_PFSOutputSelection_312763988_1121424190_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new DynamicEDDMenuValueListAttribute(typeof(Offline_PFSOutputSelection_312763988_1121424190_1_MenuItemsList),new bool[]{false},new bool[]{false});
                    // As with the display menu, the DependencyAttribute refers to a nested
                    // GlobalDep type through typeof, so renaming that type is caught at compile
                    // time; the parameter path string is not checked that way.
                    attributes[4] = new DependencyAttribute(typeof(Offline_PFSOutputSelection_312763988_1121424190_1_MenuItemsList_GlobalDep), "Parameters.PulseFrequencyState_ActInstance");
                    attributes[5] = new ConstantLabelAttribute(@"DeviceModelResources", @"PulseFrequencySwitchOutput_1", @"83b1b47c-4e27-0ce8-3f5f-4c2f24f6ba52", @"Pulse/frequency/switch output 1", @"no description available");
                    attributes[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Formulas menu, with NotPrintable at index 1 and level 4 like the coating and
                /// predefined menus. Unlike them, it uses style MenuWithDependenciesAndAction
                /// rather than MenuParent.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_PlantFormulas_324958438_1354255253_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new NotPrintableAttribute();
                    attributes[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuWithDependenciesAndAction);
                    attributes[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[4] = new ConstantEDDMenuValueListAttribute(typeof(Offline_PlantFormulas_324958438_1354255253_1_MenuItemsList));
                    attributes[5] = new ConstantLabelAttribute(@"DeviceModelResources", @"Formulas", @"7fcdc6dd-e209-c0e0-d9ce-8d983423226e", @"Formulas", @"no description available");
                    attributes[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Simulation 2 page, laid out like Simulation 3: a MenuParent at level 1 with
                /// description "Tooling Page #103.1" and its own nested item list type.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_SimulationPage2_343566690_396879129_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_SimulationPage2_343566690_396879129_1_MenuItemsList));
                    // The identifier argument is separate from the resource key SimulationX_2 and
                    // differs from Simulation 3's identifier, so each page keeps its own label
                    // entry.
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"SimulationX_2", @"0101bcb9-f4d0-b7d4-dfcf-b99a9fa29ac0", @"Simulation 2", @"Tooling Page #103.1");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
            		
                /// <summary>
                /// Configuration page, a six-slot MenuParent at level 1 with label key
                /// Configuration, whose fallback text is the same word.
                /// </summary>
                private static DataObjectDecoratorAttributeBase[] Offline_DiagConfigConfigPage_343683031_672244097_1_Attrs()
                {
                    DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[6];
                    attributes[0] = new EDDMenuConstraintAttribute();
                    attributes[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.MenuParent);
                    attributes[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Write);
                    attributes[3] = new ConstantEDDMenuValueListAttribute(typeof(Offline_DiagConfigConfigPage_343683031_672244097_1_MenuItemsList));
                    attributes[4] = new ConstantLabelAttribute(@"DeviceModelResources", @"Configuration", @"22411b21-2c14-faa7-a2f9-a3a3ccbeb4ce", @"Configuration", @"no description available");
                    attributes[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
                    return attributes;
                }
         
	}
}
