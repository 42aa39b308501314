/*
 * Static factories that each build the attribute set describing one online menu or one image of a
 * HART device model. The menu factories fill an array with the same slots in the same order: a
 * menu-constraint marker, a constant style, a read-only access setting, the type of the nested
 * item-list class that supplies the menu's entries, a resource-backed label and, in all but one, a
 * user-level validity rule. The image factories pair a no-constraints marker with an image
 * resource path. Each call allocates a new array and shares no state, so the order in which the
 * factories are called does not matter.
 */
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.EDDDataTypes;
namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
	{
		/// <summary>
		/// Builds the attributes for the second display page, a plain menu that is read-only and
		/// available from user level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DisplayPage2_1946654580_203433788_1_Attrs()
		{
		    // The array length must equal the number of slots filled below. Assigning one more
		    // slot without growing the array throws IndexOutOfRangeException, and a slot that is
		    // never assigned stays null.
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    // The menu's entries are not listed here. This stores the nested MenuItemsList type
		    // named after the same menu, so renaming that type means changing this typeof as well.
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DisplayPage2_1946654580_203433788_1_MenuItemsList));
		    // Label arguments, in order: resource set name, resource key, identifier, default text
		    // and help text. The default text "Display 2" and the help "Tooling Page #50.2" are
		    // kept as literals beside the key.
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "DisplayX_2", "a2ddeb06-cbf0-9a8c-8e73-3b3d352230a6", "Display 2", "Tooling Page #50.2");
		    // The first argument is the level number and the second is the shared
		    // _String_Parameters_LocalUserLevel value. The menus here pass either 1 or 3.
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Current-output expert page 2. It has the same slot layout as the display page, with its
		/// own item list and label key "CurrentOutputXY_1_2".
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutput_X_ExpertPage2_1953190596_712628691_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1_2", "93945d38-7050-ce04-06f3-3a24f6df3807", "Current output 1-2", "Tooling Page #76.2");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Device-information entry with mtCollection style instead of mtMenu. Access is still
		/// maRead and the user level is 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DeviceInfo_1961183064_862378087_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DeviceInfo_1961183064_862378087_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX", "f2e2e3f4-aed4-87a6-a5b2-95b997afaed4", "Device information", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Inventory-counter collection. It is one of the only two menus in this file whose
		/// user-level validity is 3 instead of 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_InventoryCounter_1963813280_882533553_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_InventoryCounter_1963813280_882533553_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "InventoryCounter", "2436ec71-eb0d-d9ce-dce5-b4b79e64ade5", "Inventory counter", "Menu for the inventory counter");
		    // A level of 3 here, compared with 1 on its siblings, is the only thing that sets this
		    // menu's user-level rule apart, so change it only on purpose.
		    returnValue[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// A second device-information menu that reuses resource key "DeviceInformationX" from the
		/// entry above. It differs in identifier, style (mtMenu versus mtCollection) and item-list
		/// type, so the shared key alone does not tell the two apart.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_DeviceInfoPage_1976468916_233893268_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_DeviceInfoPage_1976468916_233893268_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "DeviceInformationX", "1e48333e-0501-b7c8-77ae-9db4a2818fc1", "Device information", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Extended order-code record. This is the only menu factory with five slots: it has no
		/// UserLevelValidityAttribute, so no user-level rule is attached.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_Attrs()
		{
		    // The length is five because slot 5 is not used. Adding a user-level rule means
		    // growing this array to six.
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[5];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    // mtVariableGrid is used only by this menu in this file. The other menus use mtMenu or
		    // mtCollection.
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtVariableGrid);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Record_ENPDeviceOrderCodeAPS_896738495_1976468916_1_MenuItemsList));
		    // The default text ends in "@1" and the help text is "Record". Both are passed through
		    // unchanged.
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "ExtendedOrderCodeX", "c5ddeefd-bf08-8faa-a698-c5d0b6c97d73", "Extended order code @1", "Record");
		    return returnValue;
		}

		/// <summary>
		/// Current-output expert page 3. The label key "CurrentOutputXY_1_3" follows the naming of
		/// page 2, but the user level is 3 instead of 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_CurrentOutput_X_ExpertPage3_1976745029_712628691_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutput_X_ExpertPage3_1976745029_712628691_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1_3", "93955d39-7050-ce04-06f3-3a24f6df3807", "Current output 1-3", "Tooling Page #76.3");
		    returnValue[5] = new UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Management collection. Its label key and default text are both "Administration" rather
		/// than a name derived from the method name.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Management_1978406533_1354255253_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Management_1978406533_1354255253_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "Administration", "d7eeeefd-c7d6-98aa-8fbf-9ea692185b7c", "Administration", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// First of three totalizer expert pages. They differ only in the trailing index of the
		/// method name, the item-list type, the label key "TotalizerX_n", the last character of the
		/// identifier and the default text "Totalizer n".
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterExpertPage_2007123041_1403155563_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterExpertPage_2007123041_1403155563_1_MenuItemsList));
		    // For example, page 1 uses key "TotalizerX_1" and text "Totalizer 1", and page 2 below
		    // uses "TotalizerX_2" and "Totalizer 2". All three share the help text.
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_1", "2a142578-4173-440e-372d-2b15f9e5b91b", "Totalizer 1", "Page for Totalizer setup menu");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Totalizer page 2, built like page 1 apart from the index-specific values.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterExpertPage_2007123041_1403155563_2_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterExpertPage_2007123041_1403155563_2_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_2", "2a142578-4173-440e-372d-2b15f9e5b91c", "Totalizer 2", "Page for Totalizer setup menu");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Totalizer page 3, the last of the three. A fourth page would need its own item-list type
		/// and label values following the same pattern.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_TotalInventoryCounterExpertPage_2007123041_1403155563_3_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_TotalInventoryCounterExpertPage_2007123041_1403155563_3_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX_3", "2a142578-4173-440e-372d-2b15f9e5b91d", "Totalizer 3", "Page for Totalizer setup menu");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Totalizer operation page. Its key is "TotalizerX" with no index, and it points to its
		/// own item list rather than to one of the three expert pages' lists.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_OperationTotPage_2014832959_241654728_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_OperationTotPage_2014832959_241654728_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerX", "b4b39dfe-f5ef-c4cc-cde0-bb95a36d406b", "Totalizer", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// External-compensation collection, read-only and available from user level 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_ExternalCompensation_2037851406_1828870972_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ExternalCompensation_2037851406_1828870972_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "ExternalCompensation", "19d12842-3e34-031d-1e3c-625e35c1a4c8", "External compensation", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// HART configuration page, a plain menu labelled "Configuration" with help text "Tooling
		/// Page #79".
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HARTConfigPage_2044245045_571315688_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtMenu);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTConfigPage_2044245045_571315688_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "Configuration", "acdbbbef-fcfd-bdca-a6ba-72907c65aa74", "Configuration", "Tooling Page #79");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Electrode-cleaning-circuit collection. It has the same slot layout as the other
		/// collections, with its own item list and label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_ElectrodeCleaningCircuitryExpert_2069389091_1142674156_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "807d7181-d8ae-72ae-b4ac-676f70ecf74a", "Electrode cleaning circuit", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Burst-configuration collection. Like the other menus, access is maRead and the user
		/// level is 1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfig_2118029393_856299787_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_HARTBurstConfig_2118029393_856299787_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "BurstConfiguration", "1b331d51-7f09-cbdf-9eb8-83857d60bae9", "Burst configuration", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Expert collection labelled "Expert".
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Online_Expert_2144664700_0_1_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[6];
		    returnValue[0] = new EDDMenuConstraintAttribute();
		    returnValue[1] = new ConstantEDDMenuStyleAttribute(EnumMenuStyle.mtCollection);
		    returnValue[2] = new ConstantEDDMenuAccessAttribute(EnumMenuMethodAccess.maRead);
		    // Its entries come from Online_Expert_2144664700_0_1_MenuItemsList, which follows the
		    // same naming rule as every other value-list type here.
		    returnValue[3] = new ConstantEDDMenuValueListAttribute(typeof(Online_Expert_2144664700_0_1_MenuItemsList));
		    returnValue[4] = new ConstantLabelAttribute("DeviceModelResources", "Expert", "3e7256a8-9d95-6178-fb0e-1707f2ef0b2d", "Expert", "no description available");
		    returnValue[5] = new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel);
		    return returnValue;
		}

		/// <summary>
		/// Root image. Image factories carry no menu style, access, label or user-level slot, only
		/// a constraint marker and an image path.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] Root_Image_Attrs()
		{
		    // Two slots: the NoConstraintsAttribute takes the place of EDDMenuConstraintAttribute,
		    // and the second slot holds the path.
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[2];
		    returnValue[0] = new NoConstraintsAttribute();
		    // The path is given as a resource set name plus a file name, "ImageResources" and a
		    // .gif file, rather than as a file-system path.
		    returnValue[1] = new ConstantEDDImagePathAttribute("ImageResources", "Promag100.gif");
		    return returnValue;
		}

		/// <summary>
		/// Image for the right side of a menu area. It draws on the same "ImageResources" set with
		/// a different file.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] AreaMenuImageRight_425078829_2113184250_1_Image_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[2];
		    returnValue[0] = new NoConstraintsAttribute();
		    returnValue[1] = new ConstantEDDImagePathAttribute("ImageResources", "ehlogo.gif");
		    return returnValue;
		}

		/// <summary>
		/// Image for the left side of the same menu area. It uses a smaller .gif from the shared
		/// resource set, and its slot layout matches the other image factories.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] AreaMenuImageLeft_1348997780_2113184250_1_Image_Attrs()
		{
		    DataObjectDecoratorAttributeBase[] returnValue = new DataObjectDecoratorAttributeBase[2];
		    returnValue[0] = new NoConstraintsAttribute();
		    returnValue[1] = new ConstantEDDImagePathAttribute("ImageResources", "promag100_small.gif");
		    return returnValue;
		}
	}
}
