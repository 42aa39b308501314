/*
 * Static factory methods that each build the decorator attributes for one node of the HART online
 * menu tree. Every method returns a new array that begins with an EDDMenuConstraintAttribute, then
 * a menu style and NoAccess menu access. It then adds an item-list attribute whose type argument
 * is the class holding that node's children, and a label. All methods except the
 * extended-order-code record also add a user-level rule tied to the class member
 * _String_Parameters_LocalUserLevel. The methods share no state, read only constants and that
 * member, and can be called in any order.
 */
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoB = CoDIA.BasicDataTypes;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  /// <summary>
  /// Definition of menu structure for HART Online parameters (generated)
  /// <para>
  /// EDD based menu structure HA_11_3A_0201_5x1B.
  /// </para>
  /// </summary>
  public partial class DatasetMasterOnlineMenuContainer: HARTOnlineDeviceModelBase
  {
    #region Internal menu structures


    /// <summary>
    /// Describes the totalizer node. It uses the GroupCollectionDataGrid style rather than Tab, so
    /// its children are grouped into a grid, and its fixed item list comes from the
    /// Online_Totalizers_..._MenuItemsList type.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_Totalizers_1656662337_1854475706_1_Attrs()
    {
        // A new array is created on every call, so a caller that changes the returned array or its
        // elements does not change what the next call returns.
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.GroupCollectionDataGrid),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_Totalizers_1656662337_1854475706_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","TotalizerX","e2f9e5fb-c7e2-89aa-8854-43421f205f9c","Totalizer","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Display 2 tab. Its label passes a description string in the fifth position
    /// where most nodes here pass "no description available". The label strings are handed on as
    /// written.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_Display_2_1665710045_1202910706_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_Display_2_1665710045_1202910706_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","DisplayX_2","e0b5dcc2-d8b8-806f-2d3d-3f3a34493cb0","Display 2","Tooling Page #28.2"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Configuration tab of the HART input area. It has the same attribute layout as
    /// the other Tab nodes, so only the item list type and the label strings tell it apart.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_HARTInputConfigurationPage_1668385972_1209813798_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_HARTInputConfigurationPage_1668385972_1209813798_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","Configuration","545d2068-343e-fa06-1e1e-e303846ed2d1","Configuration","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes a System units tab. The method at the SystemUnitsExpertPage entry uses the same
    /// resource key and caption but a different item list type and identifier string, so two nodes
    /// show the same text yet list different children. Keep the two separate when editing either.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_SystemUnitsPage_1683801102_605470556_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_SystemUnitsPage_1683801102_605470556_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","SystemUnits","b1b2e4f6-f605-cace-c8a7-b6a8aa8d3458","System units","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Input tab of the HART input area. Its children come from a constant item list,
    /// and it is visible under the same user-level rule as the other tabs.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_HARTInputInputPage_1690006560_1231377116_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_HARTInputInputPage_1690006560_1231377116_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","InputX","b6be91cf-cedb-c29d-cbe8-babc6bf8386f","Input","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Device information 1 tab. Like the Display 2 tab, its label carries a
    /// description string in place of the "no description available" text.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_DeviceInfoPage1_1692626498_1961183064_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_DeviceInfoPage1_1692626498_1961183064_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","DeviceInformationX_1","0e241e4f-4155-2acf-bea3-86b18e81a6b7","Device information 1","Tooling Page #36.1"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    static DataObjectDecoratorAttributeBase[] Online_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.FlatList),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_Record_ENPDeviceOrderCodeAPS_896738495_1692626498_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","ExtendedOrderCodeX","c5ddeefd-bf08-8faa-a698-c5d0b6c97d73","Extended order code @1","Record"),
      };
    }

    /// <summary>
    /// Describes the Empty pipe detection tab. It has the standard Tab layout with a constant item
    /// list and user-level rule 1.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_EmptyPipeDetectionSelection_1706249590_563428578_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_EmptyPipeDetectionSelection_1706249590_563428578_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","EmptyPipeDetection","ce52397d-5134-f811-dd15-27f40210154f","Empty pipe detection","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Process parameters tab. Its children are fixed by the
    /// Online_ProcessParametersPage_..._MenuItemsList type, and adding or removing items is done in
    /// that type, not here.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_ProcessParametersPage_1708772557_1142674156_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_ProcessParametersPage_1708772557_1142674156_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","ProcessParameters","03f8173a-3337-f913-0a5e-25d9c7abcee5","Process parameters","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Current output 1 grid. It is the only node in this file whose item list is
    /// declared through DynamicEDDMenuValueListAttribute rather than the constant form.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_CurrentOutputSelection_1722825862_1121424190_1_Attrs()
    {
        // The dynamic list attribute takes the item list type plus two bool arrays that each hold
        // one false entry. The array gets one more element than the constant nodes because a
        // DependencyAttribute is added. That attribute pairs a _GlobalDep type with the parameter
        // path "Parameters.CurrentOutput_ActInstance", and a renamed parameter must be changed in
        // that string as well.
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.GroupCollectionDataGrid),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new DynamicEDDMenuValueListAttribute (typeof(Online_CurrentOutputSelection_1722825862_1121424190_1_MenuItemsList), new bool [] {false}, new bool [] {false}),
            new DependencyAttribute(typeof(Online_CurrentOutputSelection_1722825862_1121424190_1_MenuItemsList_GlobalDep),new string[] {"Parameters.CurrentOutput_ActInstance"}),
            new ConstantLabelAttribute ("DeviceModelResources","CurrentOutputXY_1","fc2e0747-4b47-eb0f-f9fa-36f1dec4e507","Current output 1","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the expert-level System units tab. It shares its caption and resource key with the
    /// SystemUnitsPage node but has its own item list type and identifier string.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_SystemUnitsExpertPage_1728118317_1012299316_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_SystemUnitsExpertPage_1728118317_1012299316_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","SystemUnits","021c214a-1fe1-929a-a4ef-bbe4dcbcc8c1","System units","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Diagnostic list node. It uses the GroupCollectionDataGrid style like the
    /// totalizer and burst nodes, with a constant item list.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_DiagnosticList_1748125528_862378087_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.GroupCollectionDataGrid),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_DiagnosticList_1748125528_862378087_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","DiagnosticsList","2edbb8e5-f70b-d1d2-a7b7-a38e9f709fec","Diagnostic list","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Process variables tab. It follows the standard Tab layout of six attributes.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_ProcessValuesPage_1752801226_1135896965_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_ProcessValuesPage_1752801226_1135896965_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","ProcessVariables","070c1948-2d76-8fd7-d2e1-d5aa956ca0eb","Process variables","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes the Simulation 2 tab. It is one of three nodes here whose label carries a
    /// description string instead of "no description available".
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_SimulationExpertPage2_1755821161_1119281749_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.Tab),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_SimulationExpertPage2_1755821161_1119281749_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","SimulationX_2","1d1d2816-3631-bdaa-a9cb-bcd4d591c3d4","Simulation 2","Tooling Page #103.1"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes Burst configuration 1. The three burst methods are identical in structure and
    /// differ only in the _1/_2/_3 suffix of the item list type, the resource key, the identifier
    /// string and the caption.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigX_1762106666_2118029393_1_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.GroupCollectionDataGrid),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_HARTBurstConfigX_1762106666_2118029393_1_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","BurstConfiguration_1","302dee47-6448-3c3d-f8e4-5589815ea5d9","Burst configuration 1","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes Burst configuration 2. The item list type and the label must use the same index as
    /// the method name, or the node will show one burst block's caption over another block's
    /// children.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigX_1762106666_2118029393_2_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.GroupCollectionDataGrid),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_HARTBurstConfigX_1762106666_2118029393_2_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","BurstConfiguration_2","302dee47-6448-3c3d-f9e4-5589815ea5d9","Burst configuration 2","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }

    /// <summary>
    /// Describes Burst configuration 3, the last of the three grid-style burst nodes. A further
    /// burst block would need its own method and item list type in the same pattern.
    /// </summary>
    static DataObjectDecoratorAttributeBase[] Online_HARTBurstConfigX_1762106666_2118029393_3_Attrs()
    {
        return new DataObjectDecoratorAttributeBase [] {
            new EDDMenuConstraintAttribute (),
            new ConstantEDDMenuStyleAttribute ( EnumMenuStyle.GroupCollectionDataGrid),
            new ConstantEDDMenuAccessAttribute ( EnumMenuMethodAccess.NoAccess),
            new ConstantEDDMenuValueListAttribute (typeof(Online_HARTBurstConfigX_1762106666_2118029393_3_MenuItemsList)),
            new ConstantLabelAttribute ("DeviceModelResources","BurstConfiguration_3","302dee47-6448-3c3d-fae4-5589815ea5d9","Burst configuration 3","no description available"),
            new UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel),
      };
    }
    #endregion

  };
}
