/*
 * Builds the fixed decoration for a set of online menus, one private static factory per menu, each
 * returning a new array of attribute objects. Every factory follows the same pattern: a menu
 * constraint marker, a style (tabbed table or dialog), a required access setting, the nested
 * item-list type, a label drawn from "DeviceModelResources", and a user-level validity bound to
 * the shared `_String_Parameters_LocalUserLevel`. Only the display menu differs: its item list is
 * dynamic and carries a dependency on a module-availability parameter. No state is kept between
 * calls, so the factories can be called in any order and any number of times.
 */
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  using global::CoDIA.Extension.Frameworks.DataObjects;
  using global::CoDIA.Extension.Frameworks.DataObjects.Attributes;
  using global::CoDIA.Extension.Frameworks.DataObjects.Framework;
  using global::CoDIA.Extension.Frameworks.DataObjects.Framework.Delegates;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.BlockParameters.Cooperation;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.BlockParameters.DeviceModel;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Parameters;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Parameters.Delegates;
  using global::CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Parameters.Variables;
  using global::CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Parameters;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Parameters.Constraints;
  using global::CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Parameters.ParameterImplMembers;
  using global::CoDIA.Extension.Interfaces;
  using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.EnumTypes;
  using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B.Delegates;
  using global::CoDIA.Extension.EDDDataTypes;
  
  public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
  {
    /// <summary>
    /// Returns seven attributes for the coating page. It is one of two factories in this file that
    /// add `NotPrintableAttribute`, which is why its array has seven slots instead of six.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_CoatingPropertiesPage_161936126_1635201968_1_Attrs()
    {
      // The array length must match the highest index filled plus one. A larger size leaves
      // trailing null entries, and a smaller one throws `IndexOutOfRangeException` at the last
      // assignment.
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
      attrs[0] = new EDDMenuConstraintAttribute();
      // Inserting this marker at index 1 moves style, access, item list, label and user level one
      // slot later than in the six-entry factories. Adding or removing an attribute anywhere means
      // renumbering every slot after it and resizing the array.
      attrs[1] = new NotPrintableAttribute();
      attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      // The item list is given as a type, not an instance. The nested `_MenuItemsList` class named
      // here must exist under this exact name, or the file will not compile.
      attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_CoatingPropertiesPage_161936126_1635201968_1_MenuItemsList));
      // The label takes five strings: the resource set, a key, an identifier string, a plain text
      // and a description. Many menus here pass the same placeholder description text.
      attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Coating", "6f1a2219-2c40-0909-0c3e-f63734373347", "Coating", "no description available");
      // The first argument varies between menus in this file, taking the values 1, 2, 3 or 4. The
      // second is always the same `_String_Parameters_LocalUserLevel` member.
      attrs[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the display operation page, a tabbed-table menu. It has no
    /// `NotPrintableAttribute`, so the label sits at index 4 and the user level at index 5.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_DisplayOperationPage_169684237_1654082446_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DisplayOperationPage_169684237_1654082446_1_MenuItemsList));
      // The resource key is "OperationX", while the plain text is "Operation". Keys and texts are
      // not derived from each other, so changing one does not change the other.
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "OperationX", "0226feda-c0d8-8ca9-c9ac-d9d6d5aa9de6", "Operation", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the seven attributes for the special formulas page. Like the coating page, it is
    /// marked not printable, and it is the other menu here with a user-level argument of 4.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_SpecialFormulas_173873252_324958438_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new NotPrintableAttribute();
      attrs[2] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[3] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[4] = new ConstantEDDMenuValueListAttribute(typeof(Online_SpecialFormulas_173873252_324958438_1_MenuItemsList));
      // The key and the text are both "Predefined", and neither matches the method name. Searches
      // for this menu should use the strings, not the method name.
      attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "Predefined", "87bae2ed-1502-b4dc-c1b8-af958e1c306e", "Predefined", "no description available");
      attrs[6] = new UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the sensor adjustment menu, which uses the dialog style
    /// instead of a tabbed table.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_SensorAdjustment_176192172_1645818079_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      // The style value is the only attribute that separates dialog menus from tabbed-table menus
      // in these factories. Every other slot follows the same pattern in both kinds.
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SensorAdjustment_176192172_1645818079_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SensorAdjustment", "1f1b234b-75f0-b9e0-e3ea-a77c998cb6b3", "Sensor adjustment", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the event logbook dialog. It shares the numeric suffix
    /// 2062307054 with the sensor module and device info factories, but no code here links them.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_EventLogBookExpert_178815115_2062307054_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_EventLogBookExpert_178815115_2062307054_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "EventLogbook", "18f423cf-cda9-c6b9-d7e5-f7cf7a9180d1", "Event logbook", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the sensor page of the diagnostic configuration, a tabbed
    /// table with a user-level argument of 1.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_DiagConfigSensorPage_179405395_672244097_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DiagConfigSensorPage_179405395_672244097_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Sensor", "a6aeacb7-c2d7-99d2-c1c2-d7d2c9923c73", "Sensor", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the verification dialog. This is one of two factories here
    /// whose user-level argument is 2.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_HeartbeatPerformVerificationExpert_190471456_129948740_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatPerformVerificationExpert_190471456_129948740_1_MenuItemsList));
      // The plain text ends with a trailing space. It is passed through exactly as written, so any
      // comparison against this text has to include the space.
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "VerificationPerforming", "74a2529e-b0a1-9cbe-aeac-b29afdeb1039", "Performing verification ", "no description available");
      attrs[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the sensor module dialog. This is one of two factories here
    /// whose user-level argument is 3; the other is the test points dialog.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_ModuleSensor_198074752_2062307054_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ModuleSensor_198074752_2062307054_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "ModuleSensor", "d2cef304-15fb-8687-97b6-b49aac1a3155", "Sensor module", "no description available");
      attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the display dialog's seven attributes. It is the only factory here that replaces the
    /// constant item list with a dynamic list and adds a dependency, which accounts for the extra
    /// slot.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_DisplayExpert_203433788_1354255253_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[7];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      // The dynamic item list receives the item-list type plus two bool arrays of equal length.
      // Each array holds two entries, and all four values are false.
      attrs[3] = new DynamicEDDMenuValueListAttribute(
        typeof(Online_DisplayExpert_203433788_1354255253_1_MenuItemsList),
        new bool[]{
          false,
          false},
        new bool[]{
          false,
          false}
      );
      // The dependency links the `_GlobalDep` type to the single parameter path
      // "Parameters.MDI_ModuleAvailable_4". The path is a plain string, so renaming that parameter
      // breaks the link without any compile error.
      attrs[4] = new DependencyAttribute(
        typeof(Online_DisplayExpert_203433788_1354255253_1_MenuItemsList_GlobalDep),
        new string[]{
          "Parameters.MDI_ModuleAvailable_4"}
      );
      // The label comes after the dependency at index 5, and the user level is at index 6. Moving
      // the dependency means shifting both and checking the array size of 7.
      attrs[5] = new ConstantLabelAttribute("DeviceModelResources", "DisplayX", "86eac5fe-1315-ba96-a89a-3c3c331f2a7c", "Display", "no description available");
      attrs[6] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the first simulation page, a tabbed table. Its key,
    /// "SimulationX_1", and its text, "Simulation 1", follow the same numbering as the third page
    /// below.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_SimulationExpertPage1_214148137_1119281749_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationExpertPage1_214148137_1119281749_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SimulationX_1", "1d1d2816-3631-bcaa-a9cb-bcd4d590c3d4", "Simulation 1", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the third simulation page. It is laid out like the first page,
    /// but with a different item-list type and label.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_SimulationPage3_232086691_396879129_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_SimulationPage3_232086691_396879129_1_MenuItemsList));
      // Unlike most labels here, the description is not the usual placeholder. It is a page
      // reference string, which is passed through unchanged.
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "SimulationX_3", "a9bbded3-f705-c9a3-bcc3-aaa9a97990a6", "Simulation 3", "Tooling Page #103.1");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the device information dialog, with a user-level argument of 1
    /// and the standard six-slot order.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_DeviceInfoExpert_233893268_2062307054_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DeviceInfoExpert_233893268_2062307054_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX", "210b2a13-7453-12ec-d9cf-9b869b799eb9", "Device information", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the diagnostic handling page. Its method name says event
    /// handling, but its label key is "DiagnosticHandling".
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_EventHandlingPage_234410917_414131171_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_EventHandlingPage_234410917_414131171_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "DiagnosticHandling", "0f171937-644a-10c6-cae1-e3a3a18f73aa", "Diagnostic handling", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the test points dialog. This is the second factory here with a
    /// user-level argument of 3.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_TestPoints_235662438_1828870972_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TestPoints_235662438_1828870972_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Testpoints", "e1faf800-cdd1-8fb0-a754-34433900658b", "Testpoints", "no description available");
      // The user-level argument of 3 is the only thing that separates this factory's access from
      // the level-1 dialogs. Everything else is shared with them.
      attrs[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for a dialog whose method name says Operation, while its label key
    /// and text say totalizer handling. Go by the strings when tracing this menu.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_Operation_241654728_1654082446_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.Dialog);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Operation_241654728_1654082446_1_MenuItemsList));
      // The numeric suffix 1654082446 also appears on the display operation page factory. The two
      // still get separate item-list types and labels.
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerHandling", "f1e2dcca-ddca-957c-95b8-a79c9facc6a6", "Totalizer handling", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the medium temperature page, a tabbed table with a user-level
    /// argument of 1.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_MediumTemperaturePage_253804039_1410721913_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MediumTemperaturePage_253804039_1410721913_1_MenuItemsList));
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "Temperature", "0926273f-37c2-9caa-a1da-a8c1cbc8c8c5", "Temperature", "no description available");
      attrs[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
      return attrs;
    }
    /// <summary>
    /// Builds the six attributes for the min/max values page. This is the last factory in the file,
    /// and it has a user-level argument of 2 like the verification dialog.
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] Online_MinMaxValuesPage_255775407_882679735_1_Attrs()
    {
      DataObjectDecoratorAttributeBase[] attrs = new DataObjectDecoratorAttributeBase[6];
      attrs[0] = new EDDMenuConstraintAttribute();
      attrs[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.TabbedTable);
      attrs[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.Required);
      attrs[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_MinMaxValuesPage_255775407_882679735_1_MenuItemsList));
      // Like the third simulation page, this label carries a page reference as its description
      // instead of the usual placeholder text.
      attrs[4] = new ConstantLabelAttribute("DeviceModelResources", "MinMaxValuesX", "feb2bbf4-ede9-beb8-c2ed-969e798aabd0", "Min/max values", "Tooling Page #101.1");
      // Index 5 is the last slot, matching the array length of 6 declared above.
      attrs[5] = new UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel);
      return attrs;
    }
  }  
}
