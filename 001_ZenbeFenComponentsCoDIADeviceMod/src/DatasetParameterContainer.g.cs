using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;

using CoDIA.Extension.Frameworks.DataObjects.Constraints;

using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects.EDDReferenceBase;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Parameters.HCF_DatasetParameter.EDDBitEnumeratedListGenerated;
using CoDIA.Extension.Frameworks.EDDDataObjects.Parameters.HCF_DatasetParameter.EDDEnumeratedCompleteListGenerated;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
        public EDDI32DataObject LocalUserLevel;
        public EDDBitEnumerated16DataObject STD_LockingState_1;
        public EDDU16DataObject STD_ResetWriteProtection_1;
        public EDDBitEnumerated32DataObject STD_SWOptionEnabledOverview_1;
        public EDDU32DataObject STD_LicenseCode_1;
        public EDDU16DataObject STD_SetWriteProtection_1;
        public EDDU16DataObject STD_AccessCode_1;
        public EDDBitEnumerated32DataObject STD_SWOptionActiveOverview_1;
        public EDDEnumerated16DataObject STD_UserLevel_1;

        private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceFirmwareRevision_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(79),
                new ConstantHelpLinkAttribute("STD_ENPDeviceFirmwareRevision_1_1.html"),
                new ConstantStringDefaultAttribute("01.01   "),
                new ConstantStringValidationRegexAttribute("^.{0,8}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(8),
                new ConstantLabelAttribute("DeviceModelResources", "FirmwareVersion", "2a5b613c-36f7-88c6-ba00-bf98cab5c80e", "Firmware version", "no description available"),
                new UserLevelValidityAttribute(1)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_GeniXMLBuildNumber_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(120),
                new ConstantHelpLinkAttribute(""),
                new ConstantU32DefaultAttribute(201u),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new ConstantLabelAttribute("DeviceModelResources", "BuildNumberXML", "a6c006f4-e700-90bd-b9f4-a2bbbc305b4e", "XML build number", "Automatic generated number"),
                new UserLevelValidityAttribute(4)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceOrderCodeAPS3_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(112),
                new ConstantHelpLinkAttribute("STD_ENPDeviceOrderCodeAPS3_1_1.html"),
                new ConstantStringDefaultAttribute("--------------------"),
                new ConstantStringValidationRegexAttribute("^.{0,20}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(20),
                new DependencyAttribute(typeof(STD_ENPDeviceOrderCodeAPS3_1_GlobalDep), new string[]{"STD_LockingState_1"}),
                new ConstantLabelAttribute("DeviceModelResources", "ExtendedOrderCodeX_3", "f0194d21-705e-d2c6-8ef4-ab99a68ec1da", "Extended order code 3", "no description available"),
                new UserLevelAttribute(1,3)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_FactoryDataValid_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(124),
                new ConstantHelpLinkAttribute(""),
                new ConstraintAttribute(typeof(U8MinMaxRule)),
                new UserLevelValidityAttribute(3)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_ResetWriteProtection_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(97),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute((ushort)0, (ushort)65535),
                new ConstraintAttribute(typeof(U16MinMaxRule)),
                new DependencyAttribute(typeof(STD_ResetWriteProtection_1_GlobalDep), new string[]{"STD_LockingState_1"}),
                new RefreshParametersAttribute(new string[]{"STD_LockingState_1", "STD_ResetWriteProtection_1", "STD_SetWriteProtection_1"}),
                new ConstantLabelAttribute("DeviceModelResources", "ResetWriteProtectionCode", "1a45676f-5150-0b31-1bf7-c9b5f7d8ebac", "Reset write protection", "no description available"),
                new ConstantHelpAttribute("DeviceModelResources", "ResetWriteProtectionCode_TT", "115c7656-4a50-210a-3941-11ebe5dd91f3", "Reset write protection code", "no description available"),
                new UserLevelAttribute(1,2)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_ENPDeviceOrderCodeAPS1_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(110),
                new ConstantHelpLinkAttribute("STD_ENPDeviceOrderCodeAPS1_1_1.html"),
                new ConstantStringDefaultAttribute("--------------------"),
                new ConstantStringValidationRegexAttribute("^.{0,20}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(20),
                new DependencyAttribute(typeof(STD_ENPDeviceOrderCodeAPS1_1_GlobalDep), new string[]{"STD_LockingState_1"}),
                new ConstantLabelAttribute("DeviceModelResources", "ExtendedOrderCodeX_1", "f0194d21-705e-d0c6-8ef4-ab99a68ec1d8", "Extended order code 1", "no description available"),
                new UserLevelAttribute(1,3)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_SetWriteProtection_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(96),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute((ushort)0, (ushort)65535),
                new ConstraintAttribute(typeof(U16MinMaxRule)),
                new DependencyAttribute(typeof(STD_SetWriteProtection_1_GlobalDep), new string[]{"STD_LockingState_1"}),
                new RefreshParametersAttribute(new string[]{"STD_LockingState_1", "STD_ResetWriteProtection_1", "STD_SetWriteProtection_1"}),
                new ConstantLabelAttribute("DeviceModelResources", "SetWriteProtectionCode", "2d323b70-6b0f-9f99-cdf8-d4cfd992deea", "Set write protection", "no description available"),
                new UserLevelAttribute(1,2)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_FieldbusType_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(6),
                new ConstantHelpLinkAttribute(""),
                new ConstantU8DefaultAttribute(0),
                new ConstantEDDEnumeratedListAttribute(typeof(FieldbusType_ENUM8)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new ConstantLabelAttribute("DeviceModelResources", "FieldbusType", "cddcf111-038b-3417-4666-4d6574666a96", "Fieldbus Type", "no description available"),
                new UserLevelValidityAttribute(3)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_SWOptionEnabledOverview_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(118),
                new ConstantHelpLinkAttribute(""),
                new ConstantU32DefaultAttribute(0u),
                new DynamicEDDBitEnumeratedListAttribute(typeof(SWOptionEnabledOverview_BIT_ENUM32)),
                new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                new DependencyAttribute(typeof(STD_SWOptionEnabledOverview_1_GlobalDep), new string[]{"LocalUserLevel"}),
                new ConstantLabelAttribute("DeviceModelResources", "SWOptionEnabledOverview", "3848fe44-5845-0332-293e-4ec1a9eae2ef", "SW option enabled overview", "This parameters shows the customer ordered software options."),
                new UserLevelValidityAttribute(1)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_UDLVerificationDelay_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(116),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(120),
                new ConstantUnitAttribute("DeviceModelResources", "Second_s", "c78b8e97-9483-4544-467b-4e44725a4787", "s", "UNIT"),
                new ConstraintAttribute(typeof(U16MinMaxRule)),
                new ConstantLabelAttribute("DeviceModelResources", "UDLVerifyDelay", "add0d1d6-e400-b0be-bbdd-9cacbcc6e162", "UDL verify delay", "no description available"),
                new UserLevelValidityAttribute(1)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_LicenseCode_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(117),
                new ConstantHelpLinkAttribute("STD_LicenseCode_1_1.html"),
                new ConstantRangeAttribute(0u, uint.MaxValue),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new DependencyAttribute(typeof(STD_LicenseCode_1_GlobalDep), new string[]{"STD_LockingState_1"}),
                new RefreshParametersAttribute(new string[]{"STD_LicenseCode_1", "STD_SWOptionActiveOverview_1", "STD_SWOptionEnabledOverview_1"}),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "ActivateSWOption", "9dafe2fb-07ee-75b3-2883-5e697c5c8697", "Activate SW option", "no description available"),
                new UserLevelAttribute(1,2)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_UDLStatus_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(115),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(33111),
                new ConstantEDDEnumeratedListAttribute(typeof(UDLStatus_ENUM16)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new ConstantLabelAttribute("DeviceModelResources", "UDLStatus", "598a9786-5e85-2a2a-3373-673c635e8b20", "UDL status", "no description available"),
                new UserLevelValidityAttribute(1)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_UDLFeature_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new CommunicationConfigHARTAttribute(113),
                new ConstantHelpLinkAttribute(""),
                new ConstantU16DefaultAttribute(1),
                new ConstantEDDBitEnumeratedListAttribute(typeof(UDLFeature_BIT_ENUM16)),
                new ConstraintAttribute(typeof(EDDBitEnumValidationRule)),
                new ConstantLabelAttribute("DeviceModelResources", "UDLFeatures", "befd968c-8c57-343b-2b6c-394050507e92", "UDL features", "no description available"),
                new UserLevelValidityAttribute(1)
            }; 
        }

        private static DataObjectDecoratorAttributeBase[] STD_AccessCode_1_Attrs() 
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(91),
                new ConstantHelpLinkAttribute("STD_AccessCode_1_1.html"),
                new ConstantRangeAttribute((ushort)0, (ushort)9999),
                new ConstraintAttribute(typeof(U16MinMaxRule)),
                new DependencyAttribute(typeof(STD_AccessCode_1_Refresh), new string[]{"STD_SWOptionActiveOverview_1", "STD_UserLevel_1"}),
                new RefreshParametersAttribute(new string[]{"STD_AccessCode_1", "STD_SWOptionActiveOverview_1", "STD_UserLevel_1"}),
                new ConstantLabelAttribute("DeviceModelResources", "EnterAccessCode", "9bf7cbfb-f0bc-342b-5594-446c475e7a97", "Enter access code", "Eingabeparameter für Entriegelungscode für den FB-/CDI-Kanal"),
                new ConstantHelpAttribute("DeviceModelResources", "EnterAccessCode_TT", "c3c003f5-b6d8-6f98-7667-733b6b6c7c75", "Enter access code to disable write protection of parameters", "Eingabeparameter für Entriegelungscode für den FB-/CDI-Kanal"),
                new UserLevelAttribute(1)
            }; 
        }
    }
}
