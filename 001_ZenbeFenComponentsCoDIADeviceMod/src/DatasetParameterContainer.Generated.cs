/*
 * Declares the data objects for a set of display-related device parameters. For ten of those
 * parameters it also provides private static methods, each of which builds a new array of
 * decorator attributes describing one parameter: HART communication number, visibility, help link,
 * default, allowed enumeration or numeric range, validation rule, dependency rule, dataset
 * membership, resource-keyed label and help text, and user levels. The parameters are linked only
 * through name strings: dependency and refresh lists repeat field names declared here, such as
 * MDI_ModuleAvailable_4 and STD_LockingState_1. Renaming a field therefore leaves those strings
 * out of step unless every list is edited too. The methods share no state, so they can be called
 * in any order.
 */
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        /// <summary>
        /// Named, together with DISP_Value01_100Percent_1, in the RefreshParametersAttribute that
        /// DISP_InputSelector01_1_Attrs builds.
        /// </summary>
        public EDDFloatDataObject DISP_Value01_0Percent_1;

        /// <summary>
        /// Named in both the dependency list and the refresh list built by
        /// DISP_BackupAction_1_Attrs.
        /// </summary>
        public EDDU8DataObject DISP_IsRestoreAvailable_1;

        /// <summary>
        /// A 16-bit enumerated object named only in the dependency list of
        /// DISP_BackupAction_1_Attrs, not in its refresh list. It is a different object from the
        /// bit-enumerated STD_LockingState_1.
        /// </summary>
        public EDDEnumerated16DataObject DISP_LockingState_1;

        /// <summary>
        /// The partner of DISP_Value01_0Percent_1 in the refresh list of
        /// DISP_InputSelector01_1_Attrs, so both names must track their fields.
        /// </summary>
        public EDDFloatDataObject DISP_Value01_100Percent_1;

        /// <summary>
        /// Like DISP_IsRestoreAvailable_1, this appears in both the dependency and refresh lists of
        /// DISP_BackupAction_1_Attrs.
        /// </summary>
        public EDDU8DataObject DISP_IsCloneAvailable_1;

        /// <summary>
        /// Described by DISP_StateOfCompDisplayAndDevice_1_Attrs, and also listed among both the
        /// dependencies and the refresh targets of DISP_BackupAction_1_Attrs.
        /// </summary>
        public EDDEnumerated16DataObject DISP_StateOfCompDisplayAndDevice_1;

        /// <summary>
        /// Described by DISP_BackupAction_1_Attrs, which names this same object inside its own
        /// refresh list.
        /// </summary>
        public EDDEnumerated16DataObject DISP_BackupAction_1;

        /// <summary>
        /// An ASCII string object that appears only in the refresh list of
        /// DISP_BackupAction_1_Attrs and in no dependency list.
        /// </summary>
        public EDDStringASCIIDataObject DISP_DeviceDateTimestamp_1;

        /// <summary>
        /// Named in the dependency list of every one of the ten attribute methods in this file, so
        /// a rename touches all ten.
        /// </summary>
        public EDDU8DataObject MDI_ModuleAvailable_4;

        /// <summary>
        /// Named in eight dependency lists. It is absent only from those of
        /// DISP_StateOfCompDisplayAndDevice_1 and DISP_UserLevel_1.
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;

        /// <summary>
        /// Describes a 16-bit enumerated parameter whose values come from
        /// MainMeasDesignationSelector_ENUM16 and are checked by EDDEnumValidationRule. The default
        /// is written as a raw ushort, so it must stay a member of that enumeration if the type
        /// changes.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_MainMeasDesignation_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)228),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_MainMeasDesignation_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)32851),
                new ConstantEDDEnumeratedListAttribute(typeof(MainMeasDesignationSelector_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_MainMeasDesignation_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "Header", "a9befccc-f6fe-a142-6472-714d736d713d", "Header", "Selection of the Optional main measured value Designation."),
                new ConstantHelpAttribute("DeviceModelResources", "Header_TT", "8af1d3fb-f8e6-91a7-a894-54677a632283", "Select header contents on local display", "Selection of the Optional main measured value Designation."),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ExpertLevel),
            };
            // A new array is created on every call, so a caller that edits the returned array does
            // not affect what later calls return.
            return attrs;
        }

        /// <summary>
        /// Follows the same shape as DISP_InputSelector02_1_Attrs but takes its values from
        /// DisplayInputSelectorWithoutNone_ENUM16. It adds a RefreshParametersAttribute naming the
        /// two DISP_Value01 scale fields, and it is the only method here with a refresh list other
        /// than the backup one.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_InputSelector01_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)223),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_InputSelector01_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)33122),
                new ConstantEDDEnumeratedListAttribute(typeof(DisplayInputSelectorWithoutNone_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_InputSelector01_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new RefreshParametersAttribute(new[] { "DISP_Value01_0Percent_1", "DISP_Value01_100Percent_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "ValueXDisplay_1", "addfe8d0-f90e-a5b9-87bb-bb42705c7a9f", "Value 1 display", "Selects the block sending data to the display block"),
                new ConstantHelpAttribute("DeviceModelResources", "ValueDisplay_TT", "abc9fc09-05e6-9e8e-83d3-6c64696c8487", "Select the measured value that is shown on the local display", "Selects the block sending data to the display block"),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ExpertLevel),
            };
            return attrs;
        }

        /// <summary>
        /// Differs from the configuration parameters in three ways: it has no
        /// DatasetAffinityAttribute, depends only on MDI_ModuleAvailable_4 rather than also on
        /// STD_LockingState_1, and pairs ServiceLevel with ClearingLevel instead of ExpertLevel.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_StateOfCompDisplayAndDevice_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)252),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute((ushort)33161),
                new ConstantEDDEnumeratedListAttribute(typeof(ResultOfComparison_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_StateOfCompDisplayAndDevice_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4" }),
                new ConstantLabelAttribute("DeviceModelResources", "ComparisonResult", "eb504c52-636f-dee1-3dc4-d8b80199f8f1", "Comparison result", "no description available"),
                new ConstantHelpAttribute("DeviceModelResources", "StateOfCompDisplayAndDevice_TT", "85a3dca6-b376-d524-187a-f4670f0c390c", "Comparison between present device data and display backup", "no description available"),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ClearingLevel),
            };
            return attrs;
        }

        /// <summary>
        /// The most connected parameter in the file. It is NotPersistent and draws its choices
        /// through DynamicEDDEnumeratedListAttribute rather than the constant list used elsewhere.
        /// Its dependency rule gets six names, and its refresh attribute takes 1500 plus five names
        /// that include its own. Like the comparison state and user level parameters, it carries no
        /// DatasetAffinityAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_BackupAction_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new NotPersistentAttribute(),
                new CommunicationConfigHARTAttribute((short)250),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute((ushort)32982),
                new DynamicEDDEnumeratedListAttribute(typeof(HistoRomBackupAction_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_BackupAction_1_GlobalDep),
                    new string[] { "DISP_IsCloneAvailable_1", "DISP_IsRestoreAvailable_1", "DISP_LockingState_1", "MDI_ModuleAvailable_4", "DISP_StateOfCompDisplayAndDevice_1", "STD_LockingState_1" }),
                new RefreshParametersAttribute(1500, new[] { "DISP_BackupAction_1", "DISP_DeviceDateTimestamp_1", "DISP_IsCloneAvailable_1", "DISP_IsRestoreAvailable_1", "DISP_StateOfCompDisplayAndDevice_1" }),
                new ConstantLabelAttribute("DeviceModelResources", "ConfigurationManagement", "3fc8e810-0005-a287-88de-a1afd7ccdd0a", "Configuration management", "no description available"),
                new ConstantHelpAttribute("DeviceModelResources", "ConfigurationManagement_TT", "f3326b05-fee7-7777-c0c4-b6cbd9cfee19", "Select action for managing the device data in the display module", "no description available"),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ExpertLevel),
            };
            return attrs;
        }

        /// <summary>
        /// A float parameter with default 0 inside the constant range 0 to 999.9, shown in seconds
        /// through the Second_s unit key. FloatMinMaxRule receives 0.00001 as an extra argument. In
        /// printf-style format "6.1f", the top value 999.9 prints as " 999.9": width 6 with one
        /// decimal.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_DampingTime_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)219),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_DampingTime_1_1.html"),
                new ConstantFloatDefaultAttribute((float)0),
                new ConstantRangeAttribute((float)0, (float)999.9),
                new ConstantEDDEditDisplayFormatAttribute("6.1f"),
                new ConstantUnitAttribute("DeviceModelResources", "Second_s", "557694a3-856a-fb44-6620-e1f710060d2d", "s", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), (float)0.00001),
                new DependencyAttribute(typeof(DISP_DampingTime_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "DampingDisplay", "97e5eb01-07ec-9e0c-5555-5e48746c828f", "Display damping ", "Damping setting per input on Display"),
                new ConstantHelpAttribute("DeviceModelResources", "DisplayDamping_TT", "a9da0809-f3d1-5b98-8b89-55687c678671", "Set display reaction time to fluctuations in the measured value ", "Damping setting per input on Display"),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ExpertLevel),
            };
            return attrs;
        }

        /// <summary>
        /// An enumerated parameter like the designation one, with its raw ushort default drawn from
        /// DecimalPlacesSelector_ENUM16, the same validation rule, and the same two dependency
        /// names.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_DecimalPlaces01_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)220),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_DecimalPlaces01_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)33134),
                new ConstantEDDEnumeratedListAttribute(typeof(DecimalPlacesSelector_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_DecimalPlaces01_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "DecimalPlacesX_1", "afeed500-def5-8cb1-8bb5-b46b983d728f", "Decimal places 1", "Free settable number of decimal after separator for each input on the main measured value page."),
                new ConstantHelpAttribute("DeviceModelResources", "DecimalPlaces_TT", "baca07e3-efd1-a17a-97de-67af4a647489", "Select the number of decimal places for the display value", "Free settable number of decimal after separator for each input on the main measured value page."),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ExpertLevel),
            };
            return attrs;
        }

        /// <summary>
        /// A float parameter with default 5 inside the range 1 to 10, using the same extra
        /// FloatMinMaxRule argument as the damping time. Format "6.0f" shows no decimals, so 5
        /// prints as "     5". Only ServiceLevel is passed to UserLevelAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_AlternatingTime_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)214),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_AlternatingTime_1_1.html"),
                new ConstantFloatDefaultAttribute((float)5),
                new ConstantRangeAttribute((float)1, (float)10),
                new ConstantEDDEditDisplayFormatAttribute("6.0f"),
                new ConstantUnitAttribute("DeviceModelResources", "Second_s", "4f9694a4-875f-3452-587f-10628afa162d", "s", "UNIT"),
                new ConstraintAttribute(typeof(FloatMinMaxRule), (float)0.00001),
                new DependencyAttribute(typeof(DISP_AlternatingTime_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "DisplayInterval", "c3e2f90a-e4fb-8ea9-d5ec-bd756e4e72a4", "Display interval", "Time interval value in seconds for alternating the display of different measured values."),
                new ConstantHelpAttribute("DeviceModelResources", "DisplayIntervall_TT", "aeee11e9-f5d3-99c4-cee0-7ccebab8dd9d", "Set time measured values are shown on display if display alternates between values", "Time interval value in seconds for alternating the display of different measured values."),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel),
            };
            // As in every method here, the array order is the order of the initializer above, so
            // adding an attribute means placing it in that list.
            return attrs;
        }

        /// <summary>
        /// The second input selector. It uses DisplayInputSelector_ENUM16 rather than the
        /// WithoutNone variant of selector 1 and has no refresh list. It shares the help key
        /// ValueDisplay_TT with selector 1, while its label key ValueXDisplay_2 differs.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_InputSelector02_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)224),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_InputSelector02_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)32989),
                new ConstantEDDEnumeratedListAttribute(typeof(DisplayInputSelector_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_InputSelector02_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "ValueXDisplay_2", "addfe8d0-f90e-a5b9-87bc-bb43705c7a9f", "Value 2 display", "Selects the block sending data to the display block"),
                new ConstantHelpAttribute("DeviceModelResources", "ValueDisplay_TT", "abc9fc09-05e6-9e8e-84d3-6c64696c8487", "Select the measured value that is shown on the local display", "Selects the block sending data to the display block"),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel, UserLevel_ENUM.ExpertLevel),
            };
            // Returns the same fresh-array result as the other methods; no element is reused
            // between parameters.
            return attrs;
        }

        /// <summary>
        /// A layout-selection parameter restricted to MainMeasFormatSelection_ENUM16. Like
        /// DISP_AlternatingTime_1, it passes only ServiceLevel to UserLevelAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_MainMeasFormat_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute((short)229),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_MainMeasFormat_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)32771),
                new ConstantEDDEnumeratedListAttribute(typeof(MainMeasFormatSelection_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_MainMeasFormat_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4", "STD_LockingState_1" }),
                new DatasetAffinityAttribute(DatasetType_ENUM.ConfigurationParameter, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "FormatDisplay", "abeadbd6-1009-9f9d-e370-2e434a6e8479", "Format display", "Selection of page Layout for main measured value."),
                new ConstantHelpAttribute("DeviceModelResources", "FormatDisplay_TT", "b6d0dd15-03e4-8dd2-b1a5-9e3e7b765e85", "Select how measured values are shown on the display", "Selection of page Layout for main measured value."),
                new UserLevelAttribute(UserLevel_ENUM.ServiceLevel),
            };
            // Every configuration parameter method passes the same
            // DatasetType_ENUM.ConfigurationParameter and _String_UpDownloadDatasetParameter pair
            // to DatasetAffinityAttribute.
            return attrs;
        }

        /// <summary>
        /// The only method that adds DeviceReadableWritableAttribute, passing true and false. It is
        /// also the only one that uses UserLevelValidityAttribute in place of UserLevelAttribute.
        /// Like the backup action, it is NotPersistent and has no dataset affinity.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] DISP_UserLevel_1_Attrs()
        {
            var attrs = new DataObjectDecoratorAttributeBase[]
            {
                new NotPersistentAttribute(),
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute((short)236),
                new NotVisibleAttribute(),
                new ConstantHelpLinkAttribute("DISP_UserLevel_1_1.html"),
                new ConstantU16DefaultAttribute((ushort)33014),
                new ConstantEDDEnumeratedListAttribute(typeof(UserLevel_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(DISP_UserLevel_1_GlobalDep),
                    new string[] { "MDI_ModuleAvailable_4" }),
                new ConstantLabelAttribute("DeviceModelResources", "AccessStatusDisplay", "be01fcd7-f5ca-9588-baed-625f894e8a6c", "Access status display", "Status der Verriegelung der Vorortanzeige"),
                new ConstantHelpAttribute("DeviceModelResources", "AccessStatusDisplay_TT", "ccf1defa-c4da-78a9-cfe4-bad15b7c5198", "Indicates access authorization to parameters via local display", "Status der Verriegelung der Vorortanzeige"),
                new UserLevelValidityAttribute(UserLevel_ENUM.ServiceLevel),
            };
            // The attribute list here depends on MDI_ModuleAvailable_4 alone, so changes to
            // STD_LockingState_1 are not among its dependency names.
            return attrs;
        }
    }
}
