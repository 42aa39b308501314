#pragma warning disable 0184
#pragma warning disable 0219
#pragma warning disable 0649
#pragma warning disable CS0168
#pragma warning disable CS0219
#pragma warning disable CS0414


using System.Diagnostics;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.ProfiBUS.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.FOUNDATIONFieldbus.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.ProfiNET.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
  {
    #region EDD attributes

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_DiagListItem1Union_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_DiagListItem1Union_1_Attrs() 
    {
        // The array length must equal the number of slots filled below: nine here, indices 0 to 8.
        // Adding a decorator without growing the array throws IndexOutOfRangeException on the next
        // call, and growing it without filling the slot returns a null entry.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[9];
        // The two flags are passed by position, so their order decides which one is true and which
        // is false.
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        // The literal is cast to short because that is the constructor's parameter type; every
        // number used in this file is below 32767, so the cast keeps the value unchanged.
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)591);
		// The help page name repeats the parameter name, so renaming the parameter does not change
		// this string on its own.
		_attrs[2] = new ConstantHelpLinkAttribute( "SPV_DiagListItem1Union_1_1.html");
		// The U32 default pairs with the 32-bit enumeration on the next line, so the default has
		// the same width as the enumerated values.
		_attrs[3] = new ConstantU32DefaultAttribute( 0);
        // EDDEnumValidationRule in the next slot is given as a type, not an instance; it checks
        // values against this enumerated list, so the two decorators belong together.
        _attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32));
        _attrs[5] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        // The dependency class receives ten parameter names as string literals: four local names,
        // their four _MI counterparts, and the two NotCategorized names. The compiler does not
        // check these strings, so renaming a target parameter breaks the link without any build
        // error.
        _attrs[6] = new DependencyAttribute(  typeof(SPV_DiagListItem1Union_1_DiagnosisDep),  @"Failure_DiagListItem1Union_Local", 
              @"Check_DiagListItem1Union_Local", 
              @"Maintenance_DiagListItem1Union_Local", 
              @"Out_Of_Specification_DiagListItem1Union_Local", 
              @"Failure_DiagListItem1Union_Local_MI", 
              @"Check_DiagListItem1Union_Local_MI", 
              @"Maintenance_DiagListItem1Union_Local_MI", 
              @"Out_Of_Specification_DiagListItem1Union_Local_MI", 
              @"NotCategorized_DiagListItem1Union_Local", 
              @"NotCategorized_DiagListItem1Union_Local_MI");
		// The label takes five strings: a resource set, a resource key, an identifier and two
		// literal texts. The identifier is kept exactly as written.
		_attrs[7] = new ConstantLabelAttribute( @"DeviceModelResources",@"DiagnosticsX_1",@"c1ead40a-0207-7aa0-cafc-a9cd942e4f6c",@"Diagnostics 1",@"no description available");
        // Unlike the setting parameters below, this value uses UserLevelValidityAttribute with one
        // level, not UserLevelAttribute.
        _attrs[8] = new UserLevelValidityAttribute( 1);
        // The caller gets a new array on every call, so changing it does not affect later callers.
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_Diag862_SevStatusClass_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_Diag862_SevStatusClass_1_Attrs() 
    {
        // This builds the same nine-slot layout used for diagnostic 531 further down, with a
        // different HART number, help page and label.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[9];
        _attrs[0] = new CommunicationConfigHARTAttribute( (short)617);
		_attrs[1] = new ConstantHelpLinkAttribute( "SPV_Diag862_SevStatusClass_1_1.html");
		// The default of 2 has to be a member of EventClass_ENUM8 for EDDEnumValidationRule to
		// accept it. This byte-sized default goes with the 8-bit enumeration on the next line.
		_attrs[2] = new ConstantU8DefaultAttribute( 2);
        _attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8));
        _attrs[4] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        // The only watched parameter is STD_LockingState_1, so the dependency class is triggered
        // by changes to that one value.
        _attrs[5] = new DependencyAttribute(  typeof(SPV_Diag862_SevStatusClass_1_GlobalDep),  @"STD_LockingState_1");
        // The dataset affinity combines the number 3 with the shared
        // _String_UpDownloadDatasetParameter field. Parameters that leave this decorator out, such
        // as SPV_SimulationFailsafeMode_1, have no dataset affinity entry.
        _attrs[6] = new DatasetAffinityAttribute( 3,_String_UpDownloadDatasetParameter);
        _attrs[7] = new ConstantLabelAttribute( @"DeviceModelResources",@"AssignLevelOfEventNoX_862",@"bb1c3c3c-8b3b-2203-3b1a-f0ebd5ca9ece",@"Assign behavior of diagnostic no. 862",@"no description available");
        // This two-argument user level differs from the one-argument forms used for
        // SPV_SimulationEvent_1 and SPV_PowerOnCounter_1.
        _attrs[8] = new UserLevelAttribute( 1, 2);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_DispFilterOption_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_DispFilterOption_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[9];
        _attrs[0] = new CommunicationConfigHARTAttribute( (short)526);
		// The help link is an empty verbatim string; no help page name is given for this
		// parameter.
		_attrs[1] = new ConstantHelpLinkAttribute( @"");
		// The default 255 is the largest byte value and must be a member of FilterOptions_ENUM8 to
		// pass the enumeration rule.
		_attrs[2] = new ConstantU8DefaultAttribute( 255);
        _attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(FilterOptions_ENUM8));
        _attrs[4] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        _attrs[5] = new DependencyAttribute(  typeof(SPV_DispFilterOption_1_GlobalDep),  @"STD_LockingState_1");
        _attrs[6] = new DatasetAffinityAttribute( 3,_String_UpDownloadDatasetParameter);
        _attrs[7] = new ConstantLabelAttribute( @"DeviceModelResources",@"FilterOptions",@"c5eefbe8-ec0b-b2ba-d602-4131754c5394",@"Filter options",@"no description available");
        _attrs[8] = new UserLevelAttribute( 1, 2);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_SimulationFailsafeMode_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_SimulationFailsafeMode_1_Attrs() 
    {
        // No dataset affinity is listed here, so the nine slots hold a help text decorator in its
        // place.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[9];
        _attrs[0] = new CommunicationConfigHARTAttribute( (short)528);
		_attrs[1] = new ConstantHelpLinkAttribute( "SPV_SimulationFailsafeMode_1_1.html");
		// The default 33004 fits the 16-bit range of ConstantU16DefaultAttribute, which has a
		// maximum of 65535. It must appear in OffOn_ENUM16 to pass EDDEnumValidationRule.
		_attrs[2] = new ConstantU16DefaultAttribute( 33004);
        _attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM16));
        _attrs[4] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        _attrs[5] = new DependencyAttribute(  typeof(SPV_SimulationFailsafeMode_1_GlobalDep),  @"STD_LockingState_1");
        _attrs[6] = new ConstantLabelAttribute( @"DeviceModelResources",@"SimulationDeviceAlarm",@"2213582a-4956-2628-cdf5-c0d4cbbed9fb",@"Simulation device alarm",@"no description available");
		// ConstantHelpAttribute takes the same five-string layout as the label on the line above,
		// but with its own key and identifier.
		_attrs[7] = new ConstantHelpAttribute( @"DeviceModelResources",@"SimulationDeviceAlarm_TT",@"de4d314e-506b-181c-2c38-dbbfcbcbe0fb",@"Switch the device alarm on and off",@"no description available");
        _attrs[8] = new UserLevelAttribute( 1, 2);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_NumEntriesEventList_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_NumEntriesEventList_1_Attrs() 
    {
        // Six slots only: there is no default, enumeration or dependency, so validation relies on
        // the U16 range rule alone.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[6];
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)537);
		_attrs[2] = new ConstantHelpLinkAttribute( @"");
        // U16MinMaxRule is attached without a ConstantRangeAttribute in this array, unlike the U32
        // parameters that declare 0 to 4294967295 explicitly.
        _attrs[3] = new ConstraintAttribute( typeof(U16MinMaxRule));
		// The last text of this label is in German, unlike most labels in this file.
		_attrs[4] = new ConstantLabelAttribute( @"DeviceModelResources",@"NumEntriesList",@"a5f3f6df-e011-acb9-d2df-a1e8f7ae4392",@"Entries list",@"Anzahl der gefilterten Einträgein in der Ereignisliste");
        _attrs[5] = new UserLevelValidityAttribute( 1);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_EventClassRangeFrequencyOut_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_EventClassRangeFrequencyOut_1_Attrs() 
    {
        // Ten slots, indices 0 to 9, because this array adds a visibility decorator to the usual
        // nine-slot layout.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[10];
        _attrs[0] = new CommunicationConfigHARTAttribute( (short)573);
        // NotVisibleAttribute takes no arguments; it is the only difference in layout from the
        // other event-class parameters.
        _attrs[1] = new NotVisibleAttribute();
		_attrs[2] = new ConstantHelpLinkAttribute( "SPV_EventClassRangeFrequencyOut_1_1.html");
		// The default 33297 is within the ushort range and must belong to EventClass_ENUM16. This
		// parameter uses the 16-bit enumeration while the SevStatusClass parameters use the 8-bit
		// one.
		_attrs[3] = new ConstantU16DefaultAttribute( 33297);
        _attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM16));
        _attrs[5] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        // Two names are watched here, PulseFrequencyState_ActInstance and STD_LockingState_1, so a
        // change to either one reaches SPV_EventClassRangeFrequencyOut_1_GlobalDep.
        _attrs[6] = new DependencyAttribute(  typeof(SPV_EventClassRangeFrequencyOut_1_GlobalDep),  @"PulseFrequencyState_ActInstance", @"STD_LockingState_1");
        _attrs[7] = new DatasetAffinityAttribute( 3,_String_UpDownloadDatasetParameter);
        _attrs[8] = new ConstantLabelAttribute( @"DeviceModelResources",@"AssignLevelOfEventNoX_442",@"5d55535f-5a2c-ea0e-0e4e-174b3947fd0a",@"Assign behavior of diagnostic no. 442",@"no description available");
        _attrs[9] = new UserLevelAttribute( 1, 2);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_DiagItem3EventCategory_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_DiagItem3EventCategory_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[8];
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)601);
		_attrs[2] = new ConstantHelpLinkAttribute( @"");
		// The byte default 16 must be a value of EventCategory_ENUM8; SPV_PreviousEventCategory_1
		// uses the same enumeration with a default of 0.
		_attrs[3] = new ConstantU8DefaultAttribute( 16);
        _attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8));
        _attrs[5] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        _attrs[6] = new ConstantLabelAttribute( @"DeviceModelResources",@"EventCategoryX_3",@"0213e9b1-1af0-b1ca-7fe2-cacad2dbd126",@"Event category 3",@"no description available");
        _attrs[7] = new UserLevelValidityAttribute( 1);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_DiagListItem4Union_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_DiagListItem4Union_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[9];
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)594);
		_attrs[2] = new ConstantHelpLinkAttribute( "SPV_DiagListItem4Union_1_1.html");
		_attrs[3] = new ConstantU32DefaultAttribute( 0);
        _attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(DeviceStates_ENUM32));
        _attrs[5] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        // The ten watched names follow the same pattern as list item 1 with Item4 in their place;
        // the names and their order must match what SPV_DiagListItem4Union_1_DiagnosisDep expects.
        _attrs[6] = new DependencyAttribute(  typeof(SPV_DiagListItem4Union_1_DiagnosisDep),  @"Failure_DiagListItem4Union_Local", 
              @"Check_DiagListItem4Union_Local", 
              @"Maintenance_DiagListItem4Union_Local", 
              @"Out_Of_Specification_DiagListItem4Union_Local", 
              @"Failure_DiagListItem4Union_Local_MI", 
              @"Check_DiagListItem4Union_Local_MI", 
              @"Maintenance_DiagListItem4Union_Local_MI", 
              @"Out_Of_Specification_DiagListItem4Union_Local_MI", 
              @"NotCategorized_DiagListItem4Union_Local", 
              @"NotCategorized_DiagListItem4Union_Local_MI");
		_attrs[7] = new ConstantLabelAttribute( @"DeviceModelResources",@"DiagnosticsX_4",@"c1ead40a-0207-7da0-cafc-a9cd972e4f6c",@"Diagnostics 4",@"no description available");
        _attrs[8] = new UserLevelValidityAttribute( 1);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_SimulationEvent_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_SimulationEvent_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[8];
        _attrs[0] = new CommunicationConfigHARTAttribute( (short)606);
		_attrs[1] = new ConstantHelpLinkAttribute( @"");
		// The default 65533 is inside the declared range on the next line, so the range rule
		// accepts it.
		_attrs[2] = new ConstantU32DefaultAttribute( 65533);
        // 4294967295 is uint.MaxValue, so together with 0u the range covers every value an
        // unsigned 32-bit integer can hold, and U32MinMaxRule rejects nothing of that type.
        _attrs[3] = new ConstantRangeAttribute( 0u, 4294967295);
        _attrs[4] = new ConstraintAttribute( typeof(U32MinMaxRule));
        _attrs[5] = new DependencyAttribute(  typeof(SPV_SimulationEvent_1_GlobalDep),  @"STD_LockingState_1");
        _attrs[6] = new ConstantLabelAttribute( @"DeviceModelResources",@"SimulationDiagnosticEvent",@"0b566d6d-560b-7eb9-cee6-90ced6e8e6f8",@"Simulation diagnostic event",@"no description available");
        // UserLevelAttribute is given a single level here, 3, instead of the pair used by the
        // setting parameters.
        _attrs[7] = new UserLevelAttribute( 3);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_Diag531_SevStatusClass_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_Diag531_SevStatusClass_1_Attrs() 
    {
        // This matches the SPV_Diag862_SevStatusClass_1 layout slot for slot; only the HART
        // number, help page and label differ.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[9];
        _attrs[0] = new CommunicationConfigHARTAttribute( (short)615);
		_attrs[1] = new ConstantHelpLinkAttribute( "SPV_Diag531_SevStatusClass_1_1.html");
		_attrs[2] = new ConstantU8DefaultAttribute( 2);
        _attrs[3] = new ConstantEDDEnumeratedListAttribute(typeof(EventClass_ENUM8));
        _attrs[4] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        _attrs[5] = new DependencyAttribute(  typeof(SPV_Diag531_SevStatusClass_1_GlobalDep),  @"STD_LockingState_1");
        _attrs[6] = new DatasetAffinityAttribute( 3,_String_UpDownloadDatasetParameter);
        _attrs[7] = new ConstantLabelAttribute( @"DeviceModelResources",@"AssignLevelOfEventNoX_531",@"ba1c3c3c-8b3b-2203-3b17-edead5ca9bcb",@"Assign behavior of diagnostic no. 531",@"no description available");
        _attrs[8] = new UserLevelAttribute( 1, 2);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_PowerOnCounter_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_PowerOnCounter_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[8];
        // NotPrintableAttribute takes slot 0, where other parameters hold a read/write or
        // communication decorator, so every later slot moves down by one.
        _attrs[0] = new NotPrintableAttribute();
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)598);
		_attrs[2] = new ConstantHelpLinkAttribute( @"");
        // The same full unsigned 32-bit range as SPV_SimulationEvent_1, but without a default
        // decorator.
        _attrs[3] = new ConstantRangeAttribute( 0u, 4294967295);
        _attrs[4] = new ConstraintAttribute( typeof(U32MinMaxRule));
        // The dependency is passed with no parameter names, unlike every other DependencyAttribute
        // in this file.
        _attrs[5] = new DependencyAttribute(  typeof(SPV_PowerOnCounter_1_GlobalDep));
        _attrs[6] = new ConstantLabelAttribute( @"DeviceModelResources",@"PowerOn",@"a2c6939c-9b9a-3a54-5851-4d5689727b80",@"Power on",@"no description available");
        // This parameter is the only one in this file given level 5.
        _attrs[7] = new UserLevelAttribute( 5);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_PreviousEventCategory_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_PreviousEventCategory_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[8];
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)581);
		_attrs[2] = new ConstantHelpLinkAttribute( @"");
		// A default of 0 must also be a member of EventCategory_ENUM8 for the enumeration rule to
		// pass.
		_attrs[3] = new ConstantU8DefaultAttribute( 0);
        _attrs[4] = new ConstantEDDEnumeratedListAttribute(typeof(EventCategory_ENUM8));
        _attrs[5] = new ConstraintAttribute( typeof(EDDEnumValidationRule));
        _attrs[6] = new ConstantLabelAttribute( @"DeviceModelResources",@"EventCategoryX",@"8be7ae14-f703-bd68-bb09-b8d7e6f000e5",@"Event category",@"no description available");
        _attrs[7] = new UserLevelValidityAttribute( 1);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_DiagItem3Timestamp_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_DiagItem3Timestamp_1_Attrs() 
    {
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[10];
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)560);
		_attrs[2] = new ConstantHelpLinkAttribute( "SPV_DiagItem3Timestamp_1_1.html");
		// The default is made of spaces, and its length stays within the 14-character limit set by
		// the next lines.
		_attrs[3] = new ConstantStringDefaultAttribute( @"              ");
		// The pattern accepts 0 to 14 characters. For example, "ABC" (3) passes and a 15-character
		// string fails. Because '.' does not match a newline, any text containing a line break
		// also fails.
		_attrs[4] = new ConstantStringValidationRegexAttribute( @"^.{0,14}$");
        _attrs[5] = new ConstraintAttribute( typeof(StringRegexValidationMatchRule));
        // The size of 14 must match the upper bound in the regex above; changing one without the
        // other lets values pass one check and fail the other.
        _attrs[6] = new EDDStringSizeAttribute( 14);
        // The two refresh targets are string names. SPV_DiagItem3EventCategory_1 is built in this
        // file, and a rename of either target is not caught at compile time.
        _attrs[7] = new RefreshParametersAttribute( @"SPV_DiagItem3EventCategory_1", @"SPV_DiagListItem3Union_1");
		_attrs[8] = new ConstantLabelAttribute( @"DeviceModelResources",@"TimestampX",@"b3efbcee-0bf4-a7c5-c581-4f70632e4c87",@"Timestamp",@"no description available");
        _attrs[9] = new UserLevelValidityAttribute( 1);
        return _attrs;
    }

    /// <summary>
    /// <para>This function returns the DatasetParameterContainer[SPV_EventListStatus_1] attributes</para>
    /// </summary>
    private static DataObjectDecoratorAttributeBase[] SPV_EventListStatus_1_Attrs() 
    {
        // Six slots, like SPV_NumEntriesEventList_1, but checked with the byte-sized U8MinMaxRule
        // instead of the U16 rule.
        DataObjectDecoratorAttributeBase[] _attrs = new DataObjectDecoratorAttributeBase[6];
        _attrs[0] = new DeviceReadableWritableAttribute( true, false);
        _attrs[1] = new CommunicationConfigHARTAttribute( (short)539);
		_attrs[2] = new ConstantHelpLinkAttribute( @"");
        _attrs[3] = new ConstraintAttribute( typeof(U8MinMaxRule));
		// The label text describes reading the current transfer state, and its description is in
		// German.
		_attrs[4] = new ConstantLabelAttribute( @"DeviceModelResources",@"PrepareState",@"affafdcd-16e8-bdbc-6c7f-146c58767d7b",@"Prepare state",@"Mit Hilfe des Parameters kann der aktuelle Status der Übertragung gelesen werden.");
        _attrs[5] = new UserLevelValidityAttribute( 1);
        return _attrs;
    }

    #endregion
  }
}
