/*
 * Builds the decorator attribute arrays for ten device parameters, setting persistence, HART
 * communication configuration, defaults, ranges, validation rules, dependencies, refresh lists,
 * labels and user levels. Each private static method allocates an array sized to the exact number
 * of attributes it sets, fills every slot by index and returns it. Nothing is shared between the
 * methods, so they can be called in any order, and each call yields fresh attribute instances.
 * Parameters refer to one another only through name strings in dependency and refresh attributes,
 * so renaming a parameter means editing those strings here as well.
 */
using System;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DeviceApplicationModules;
using CoDIA.Extension.Services;
using Enums.EDDHmPmItemCalls.Interfaces;
using Enums.EDDHmPmItemCalls;
using CoDIA.Extension.Frameworks.EDDDataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.EDDDataObjects.Constraints;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.ProgressState;
using CoDIA.Extension.ProgressState.EDDEvents;
using CoDIA.Extension.Frameworks.DataObjects.Actions;



using CoDIA.Frameworks.DeviceApplicationModules.DeviceApplicationModuleBuilder.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
   public partial class DatasetParameterContainer :DataObjectContainerBase
   {
      #region Device_DDItem_Creation
      
       /// <summary>
       /// Builds the seven attributes of Dev_CalHiLimitHours_1. It has the same slots in the same
       /// order as Dev_CalLoLimitHours_1 and differs only in the HART configuration number (646
       /// against 645) and the U8 default (23 against 1).
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_CalHiLimitHours_1_Attrs()
       {
          // The length must equal the highest index assigned plus one: a larger array leaves null
          // slots, and a smaller one makes the last assignment throw IndexOutOfRangeException.
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[7];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new DeviceReadableWritableAttribute(true, false); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[2] = new CommunicationConfigHARTAttribute(646); 
          retVal[3] = new ConstantHelpLinkAttribute("");
          // Unlike the U16 and float parameters in this file, this one sets no
          // ConstantRangeAttribute; only the rule type on the next slot names its bounds check.
          retVal[4] = new ConstantU8DefaultAttribute(23); 
          retVal[5] = new ConstraintAttribute(typeof(U8MinMaxRule)); // Constraint(@Data, U8MinMaxRule); ErrorCond(constraintMinMaxRule, @Type);
          retVal[6] = new UserLevelValidityAttribute(1); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_CalTimeMonth_1, an enumerated U16 parameter whose allowed values come from
       /// Months_ENUM16 and are checked by EDDEnumValidationRule.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_CalTimeMonth_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[10];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new CommunicationConfigHARTAttribute(632); 
          retVal[2] = new ConstantHelpLinkAttribute("Dev_CalTimeMonth_1_1.html");
          // Keep this default among the Months_ENUM16 values, since slot 5 validates the value
          // against that list.
          retVal[3] = new ConstantU16DefaultAttribute(213); 
          retVal[4] = new ConstantEDDEnumeratedListAttribute(typeof(Months_ENUM16));
          retVal[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule)); // Constraint(@Data, EDDEnumValidationRule); ErrorCond(constraintEDDEnumValidationRule, @Type);
          // STD_LockingState_1 is the same locking parameter named by the dependencies of
          // Dev_NewCalibrationFactor_1, Dev_CalHistoryCounterCompatible_1 and
          // Dev_FluctuationLevel_1.
          retVal[6] = new DependencyAttribute(typeof(Dev_CalTimeMonth_1_GlobalDep), "STD_LockingState_1"); // Dependency(Dev_CalTimeMonth_1_GlobalDep, STD_LockingState_1); ErrorCond(dependencySameCondition, @Type);
          // Dev_CalTimeDay_1 is the only parameter listed for refresh from this one.
          retVal[7] = new RefreshParametersAttribute("Dev_CalTimeDay_1"); 
          // The label takes a resource set name, a resource key, an identifier string, a short
          // text and a description, and every label and help attribute in this file follows that
          // order.
          retVal[8] = new ConstantLabelAttribute("DeviceModelResources", "Month", "4a629395-a18e-2528-786d-506683520d2c", "Month", "Month used for calibration."); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // Every parameter here that carries DeviceReadableWritableAttribute(true, false) uses
          // UserLevelValidityAttribute, and every parameter without it, like this one, uses
          // UserLevelAttribute. Keep to the same class when copying a set.
          retVal[9] = new UserLevelAttribute(2); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_SelectedLogTimestamp_1, a U32 value with no default, which Dev_LogEntryIndex_1
       /// lists for refresh together with Dev_SelectedLogValue_1.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_SelectedLogTimestamp_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[8];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new DeviceReadableWritableAttribute(true, false); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // This parameter and Dev_LogEntryIndex_1 are the only two in this file marked with
          // NotPrintableAttribute.
          retVal[2] = new NotPrintableAttribute(); 
          retVal[3] = new CommunicationConfigHARTAttribute(643); 
          retVal[4] = new ConstantHelpLinkAttribute("");
          retVal[5] = new ConstraintAttribute(typeof(U32MinMaxRule)); // Constraint(@Data, U32MinMaxRule); ErrorCond(constraintMinMaxRule, @Type);
          retVal[6] = new ConstantLabelAttribute("DeviceModelResources", "TimestampX", "a9cdd904-f9ed-a3c5-eb04-bd5d7c6b6664", "Timestamp", "no description available"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // Level 5 matches the level given to Dev_LogEntryIndex_1, whose refresh list names this
          // parameter.
          retVal[7] = new UserLevelValidityAttribute(5); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_CalLoLimitHours_1 with the same seven slots as Dev_CalHiLimitHours_1, so a
       /// change to one set usually belongs in the other too.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_CalLoLimitHours_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[7];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new DeviceReadableWritableAttribute(true, false); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[2] = new CommunicationConfigHARTAttribute(645); 
          retVal[3] = new ConstantHelpLinkAttribute("");
          retVal[4] = new ConstantU8DefaultAttribute(1); 
          retVal[5] = new ConstraintAttribute(typeof(U8MinMaxRule)); // Constraint(@Data, U8MinMaxRule); ErrorCond(constraintMinMaxRule, @Type);
          retVal[6] = new UserLevelValidityAttribute(1); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_NewCalibrationFactor_1, a hidden float parameter that is checked by a float
       /// min-max rule and tied to its state parameter and the locking state.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_NewCalibrationFactor_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[11];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new CommunicationConfigHARTAttribute(653); 
          retVal[2] = new NotVisibleAttribute(); 
          retVal[3] = new ConstantHelpLinkAttribute("");
          // ±3.4e+38 lies just inside float.MaxValue (about 3.4028e+38), so nearly every finite
          // float falls within this range.
          retVal[4] = new ConstantRangeAttribute(-3.4e+38F, 3.4e+38F); 
          retVal[5] = new ConstantEDDEditDisplayFormatAttribute("6.5f"); 
          // This is the only ConstraintAttribute here that passes a second argument besides the
          // rule type.
          retVal[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 1e-05F); // Constraint(@Data, FloatMinMaxRule, 0.00001); ErrorCond(constraintMinMaxRule, @Type);
          // Two names are passed, so this dependency is tied to both Dev_NewCalFactorState_1 and
          // STD_LockingState_1. Every other dependency in this file passes at most one name.
          retVal[7] = new DependencyAttribute(typeof(Dev_NewCalibrationFactor_1_GlobalDep), "Dev_NewCalFactorState_1", "STD_LockingState_1"); // Dependency(Dev_NewCalibrationFactor_1_GlobalDep, Dev_NewCalFactorState_1, STD_LockingState_1); ErrorCond(dependencySameCondition, @Type);
          // The 35 names cover 15 history factor entries with indexes 0 to 14, 15 history time
          // strings with the same indexes, the counter, MID_CalibrationFactor_1, the time string,
          // the state, and this parameter itself. The list is identical to the one on
          // Dev_CalHistoryCounterCompatible_1, so a change to the history length must be made in
          // both places.
          retVal[8] = new RefreshParametersAttribute("Dev_CalHistoryCalibrationFactor_1[0].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[1].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[2].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[3].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[4].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[5].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[6].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[7].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[8].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[9].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[10].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[11].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[12].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[13].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[14].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCounterCompatible_1", "MID_CalibrationFactor_1", "Dev_CalTimeHistoryEntriesString_1[0].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[1].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[2].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[3].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[4].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[5].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[6].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[7].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[8].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[9].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[10].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[11].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[12].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[13].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[14].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeString_1", "Dev_NewCalFactorState_1", "Dev_NewCalibrationFactor_1"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[9] = new ConstantLabelAttribute("DeviceModelResources", "CalibrationFactor", "1d2df7f4-0bf1-a7c6-d3ea-bedecfacc7d0", "Calibration factor", "Massflow calibration factor which is entered in calibration history."); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[10] = new UserLevelAttribute(3); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_CalHistoryCounterCompatible_1, a U16 counter. Along with Dev_LogEntryIndex_1,
       /// it is one of the two parameters here without NotPersistentAttribute.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_CalHistoryCounterCompatible_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[8];
          retVal[0] = new CommunicationConfigHARTAttribute(691); 
          retVal[1] = new ConstantHelpLinkAttribute("");
          // 0 to 65535 is exactly the full unsigned 16-bit range, so every U16 value lies inside
          // it.
          retVal[2] = new ConstantRangeAttribute(0, 65535); 
          retVal[3] = new ConstraintAttribute(typeof(U16MinMaxRule)); // Constraint(@Data, U16MinMaxRule); ErrorCond(constraintMinMaxRule, @Type);
          retVal[4] = new DependencyAttribute(typeof(Dev_CalHistoryCounterCompatible_1_GlobalDep), "STD_LockingState_1"); // Dependency(Dev_CalHistoryCounterCompatible_1_GlobalDep, STD_LockingState_1); ErrorCond(dependencySameCondition, @Type);
          // This list matches the one on Dev_NewCalibrationFactor_1 entry for entry, including
          // this counter's own name.
          retVal[5] = new RefreshParametersAttribute("Dev_CalHistoryCalibrationFactor_1[0].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[1].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[2].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[3].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[4].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[5].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[6].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[7].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[8].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[9].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[10].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[11].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[12].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[13].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCalibrationFactor_1[14].Dev_CalHistoryCalibrationFactor_1", "Dev_CalHistoryCounterCompatible_1", "MID_CalibrationFactor_1", "Dev_CalTimeHistoryEntriesString_1[0].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[1].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[2].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[3].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[4].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[5].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[6].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[7].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[8].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[9].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[10].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[11].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[12].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[13].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeHistoryEntriesString_1[14].Dev_CalTimeHistoryEntriesString_1", "Dev_CalTimeString_1", "Dev_NewCalFactorState_1", "Dev_NewCalibrationFactor_1"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[6] = new ConstantLabelAttribute("DeviceModelResources", "CalibrationCounter", "375d6750-456a-da39-3659-bfa4e0bdde08", "Calibration counter", "This is the count a device has calibrated (CalHistoryCounter) but with a datetype which is compatible to Modbus"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // Two levels are passed here, as for Dev_FluctuationLevel_1; all other parameters in
          // this file pass one.
          retVal[7] = new UserLevelAttribute(3, 4); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_Progress_1, a U8 value with a percent unit, a label and a help text.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_Progress_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[10];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new DeviceReadableWritableAttribute(true, false); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // This is the only HART configuration attribute in this file that is given a second
          // argument, here true.
          retVal[2] = new CommunicationConfigHARTAttribute(649, true); 
          retVal[3] = new ConstantHelpLinkAttribute("Dev_Progress_1_1.html");
          retVal[4] = new ConstantUnitAttribute("DeviceModelResources", "Percent_%", "61815c95-450b-e608-0211-10060a080932", "%", "UNIT"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[5] = new ConstraintAttribute(typeof(U8MinMaxRule)); // Constraint(@Data, U8MinMaxRule); ErrorCond(constraintMinMaxRule, @Type);
          // This is the only refresh attribute here that starts with an integer, 3000, before the
          // names. The list names Dev_Progress_1 itself along with nine HBT_ parameters.
          retVal[6] = new RefreshParametersAttribute(3000, "HBT_OperationHours_1", "HBT_PerformVerification_1", "Dev_Progress_1", "HBT_VerificationCounter_1", "HBT_VerificationDateTime_1", "HBT_VerificationInputOutputResult_1", "HBT_VerificationOverallResult_1", "HBT_VerificationSensElectronicResult_1", "HBT_VerificationSensorResult_1", "HBT_VerificationStatus_1"); 
          retVal[7] = new ConstantLabelAttribute("DeviceModelResources", "Progress", "58888358-8c76-3866-8092-537c85fc1624", "Progress", "no description available"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // The help attribute uses the same argument layout as the label above it, with a
          // distinct key and identifier string.
          retVal[8] = new ConstantHelpAttribute("DeviceModelResources", "Progress_TT", "54785f91-707d-566f-7476-8379695c5d32", "Shows the progress of the process", "no description available"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[9] = new UserLevelValidityAttribute(1); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_LogEntryIndex_1, a U16 index whose change lists the selected log timestamp and
       /// the selected log value for refresh.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_LogEntryIndex_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[9];
          retVal[0] = new NotPrintableAttribute(); 
          retVal[1] = new CommunicationConfigHARTAttribute(642); 
          retVal[2] = new ConstantHelpLinkAttribute("");
          // The full unsigned 16-bit range, the same bounds as the counter above.
          retVal[3] = new ConstantRangeAttribute(0, 65535); 
          retVal[4] = new ConstraintAttribute(typeof(U16MinMaxRule)); // Constraint(@Data, U16MinMaxRule); ErrorCond(constraintMinMaxRule, @Type);
          // Only the dependency type is passed, with no parameter names, unlike every other
          // DependencyAttribute in this file.
          retVal[5] = new DependencyAttribute(typeof(Dev_LogEntryIndex_1_GlobalDep)); 
          retVal[6] = new RefreshParametersAttribute("Dev_SelectedLogTimestamp_1", "Dev_SelectedLogValue_1"); 
          retVal[7] = new ConstantLabelAttribute("DeviceModelResources", "LogEntryIndex", "c908b604-f5f0-b656-4a7f-3675712080a7", "Log entry index", "no description available"); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[8] = new UserLevelAttribute(5); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_RecommendedDamping_1, a hidden string parameter of at most six characters
       /// whose dependency names Dev_FluctuationLevel_1.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_RecommendedDamping_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[12];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new DeviceReadableWritableAttribute(true, false); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[2] = new CommunicationConfigHARTAttribute(638); 
          retVal[3] = new NotVisibleAttribute(); 
          retVal[4] = new ConstantHelpLinkAttribute("");
          // The default "0-3 s " is exactly six characters, trailing space included, so it fits
          // both the pattern and the size of 6 below. A longer default would fail its own
          // validation.
          retVal[5] = new ConstantStringDefaultAttribute("0-3 s "); 
          // Between the anchors, .{0,6} allows zero to six characters: "0-3 s" (five characters)
          // matches, while "10-20 s" (seven characters) does not.
          retVal[6] = new ConstantStringValidationRegexAttribute("^.{0,6}$"); // Expression: ^.{0,6}$, Options: None"
          retVal[7] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule)); // Constraint(@Data, StringRegexValidationMatchRule); ErrorCond(constraintMinMaxRule, @Type);
          // Keep this size equal to the upper bound in the regex above, or the declared size and
          // the validated length disagree.
          retVal[8] = new EDDStringSizeAttribute(6); 
          // Dev_FluctuationLevel_1 in turn lists this parameter for refresh, so the two parameters
          // name each other.
          retVal[9] = new DependencyAttribute(typeof(Dev_RecommendedDamping_1_GlobalDep), "Dev_FluctuationLevel_1"); // Dependency(Dev_RecommendedDamping_1_GlobalDep, Dev_FluctuationLevel_1); ErrorCond(dependencySameCondition, @Type);
          retVal[10] = new ConstantLabelAttribute("DeviceModelResources", "RecommendedRange", "afe6f7f9-fecf-95c8-eeed-b0c4d39dd57e", "Recommended range", "Recommended damping value for outputs, depending on selection of fluctuation level."); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[11] = new UserLevelValidityAttribute(1); 
          return retVal;
       }

       /// <summary>
       /// Builds Dev_FluctuationLevel_1, an enumerated U16 selection checked against
       /// FluctuationLevel_ENUM16 and tied to STD_LockingState_1.
       /// </summary>
       private static DataObjectDecoratorAttributeBase[] Dev_FluctuationLevel_1_Attrs()
       {
          DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[11];
          retVal[0] = new NotPersistentAttribute(); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[1] = new CommunicationConfigHARTAttribute(637); 
          retVal[2] = new ConstantHelpLinkAttribute("");
          // As with the month default, keep 257 among the FluctuationLevel_ENUM16 values, since
          // slot 5 validates against that list.
          retVal[3] = new ConstantU16DefaultAttribute(257); 
          retVal[4] = new ConstantEDDEnumeratedListAttribute(typeof(FluctuationLevel_ENUM16));
          retVal[5] = new ConstraintAttribute(typeof(EDDEnumValidationRule)); // Constraint(@Data, EDDEnumValidationRule); ErrorCond(constraintEDDEnumValidationRule, @Type);
          retVal[6] = new DependencyAttribute(typeof(Dev_FluctuationLevel_1_GlobalDep), "STD_LockingState_1"); // Dependency(Dev_FluctuationLevel_1_GlobalDep, STD_LockingState_1); ErrorCond(dependencySameCondition, @Type);
          // This is the reverse link of the dependency on Dev_RecommendedDamping_1, so a change of
          // level lists the recommendation for refresh.
          retVal[7] = new RefreshParametersAttribute("Dev_RecommendedDamping_1"); 
          retVal[8] = new ConstantLabelAttribute("DeviceModelResources", "FluctuationLevel", "a9fd03f7-10db-9adb-caf1-b999e33f84a9", "Level of flow fluctuation", "Level of fluctuation, used for configuring pulsating flow. "); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          // The help attribute repeats the label's description but has its own key and short text.
          retVal[9] = new ConstantHelpAttribute("DeviceModelResources", "LevelOfFlowFluctuation_TT", "3140633b-2ddf-d4b3-dadb-9edfc7d004ee", "Select fluctuation level of measured value ", "Level of fluctuation, used for configuring pulsating flow. "); // ErrorCond(UNKNOWN_NOT_CODED_IEC_ID, "SPECSTANDARD");
          retVal[10] = new UserLevelAttribute(1, 2); 
          return retVal;
       }

       #endregion
   }
}
