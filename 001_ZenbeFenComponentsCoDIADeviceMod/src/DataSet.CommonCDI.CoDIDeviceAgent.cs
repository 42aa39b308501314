/*
 * Part of DatasetParameterContainer: three public data-object fields plus fourteen private static
 * factories, each returning a new array of decorator attributes for one data object. The
 * attributes set a CommunicationConfigHARTAttribute number, a default, a range or regex with its
 * matching constraint rule, labels and units from DeviceModelResources, a user level and, for some
 * objects, dataset affinity. DependencyAttribute names fields of this container by string
 * (STD_LockingState_1, LocalUserLevel, CDIIP_DHCPClientOnOff_1), so those strings must change
 * together with the field names. The factories keep no state and can be called in any order.
 */
#pragma warning disable 1591

#define PUBLIC_DATAOBJECTS

using System.ComponentModel;
using System.IO;

using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
    #region "Container"
    #region "Canvas"
    #endregion "Canvas"
    
    public partial class DatasetParameterContainer : DataObjectContainerBase
    {
#pragma warning disable 0169
        /// <summary>
        ///   LocalUserLevel - Datenobjekt (Global)
        /// </summary>
        public EDDI32DataObject LocalUserLevel;
#pragma warning restore 0169

        /// <summary>
        /// CDIIP_DHCPClientOnOff - Datenobjekt (Dataset)
        /// </summary>
        public EDDEnumerated8DataObject CDIIP_DHCPClientOnOff_1;

        /// <summary>
        /// STD_LockingState - Datenobjekt
        /// </summary>
        public EDDBitEnumerated16DataObject STD_LockingState_1;

        /// <summary>
        /// Builds attributes for a string of at most 32 characters. The regex ^.{0,32}$ accepts 0
        /// to 32 characters, StringRegexValidationMatchRule applies it, and
        /// EDDStringSizeAttribute(32) sets the same size. The default "Debugfile.txt" has 13
        /// characters, so it passes. The object is not printable and has dataset affinity 1 with
        /// _String_UpDownloadDatasetParameter.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_DebugFileUpload_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(299),
                new ConstantHelpLinkAttribute(""),
                new ConstantStringDefaultAttribute("Debugfile.txt"),
                new ConstantStringValidationRegexAttribute("^.{0,32}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(32),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "FileName", "b8c0dbf4-00e0-3542-5b6b-5255185a4c9d", "File name", "no description available"),
                new UserLevelAttribute(4),
            };
        }
        /// <summary>
        /// Unsigned 32-bit object whose range, uint.MinValue to uint.MaxValue checked by
        /// U32MinMaxRule, admits every 32-bit value. Its dependency on STD_LockingState_1 goes
        /// through CDIIP_ScndNameServer_1_GlobalDep. UserLevelAttribute gets two arguments here,
        /// (1, 2), where most factories pass one.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_ScndNameServer_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(288),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute(uint.MinValue, uint.MaxValue),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new DependencyAttribute(typeof(CDIIP_ScndNameServer_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_SecondaryNameServer", "194a6861-5471-cb17-2b4e-06fe27184b62", "SecondaryNameServer", "no description available"),
                new UserLevelAttribute(1, 2),
            };
        }
        /// <summary>
        /// Same length rule as the debug file name (0 to 32 characters, size 32). The default
        /// "ParameterUpload.xml" has 19 characters, so it passes. This one has user level 2 and no
        /// NotPrintableAttribute.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_WebserverParameterUpload_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(296),
                new ConstantHelpLinkAttribute(""),
                new ConstantStringDefaultAttribute("ParameterUpload.xml"),
                new ConstantStringValidationRegexAttribute("^.{0,32}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(32),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "FileName", "b6f6fbf0-fea7-858e-b6e3-b8b8c0dac0a2", "File name", "no description available"),
                new UserLevelAttribute(2),
            };
        }
        /// <summary>
        /// Enumerated 8-bit object whose allowed values come from PreciseTimeSyncState_ENUM8 and
        /// are checked by EDDEnumValidationRule, with default 1. Like the other three factories
        /// marked DeviceReadableWritableAttribute(true, false), it uses UserLevelValidityAttribute
        /// instead of UserLevelAttribute and has no dataset affinity. Its dependency names
        /// LocalUserLevel, not the locking state.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_PTPSyncState_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(284),
                new ConstantHelpLinkAttribute(""),
                new ConstantU8DefaultAttribute(1),
                new DynamicEDDEnumeratedListAttribute(typeof(PreciseTimeSyncState_ENUM8)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(CDIIP_PTPSyncState_1_GlobalDep), "LocalUserLevel"),
                new ConstantLabelAttribute("DeviceModelResources", "PTPSyncState", "cce6daee-03fb-9e3b-4b3b-4d46473a478b", "PTP Sync State", "no description available"),
                new UserLevelValidityAttribute(4),
            };
        }
        /// <summary>
        /// Range 0 to 1000 checked by U32MinMaxRule; the default 100 lies inside it and passes.
        /// ConstantUnitAttribute attaches the µs unit text from DeviceModelResources. There is no
        /// dataset affinity here, unlike the address and name-server factories.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_PTPSyncValue_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(269),
                new ConstantHelpLinkAttribute(""),
                new ConstantU32DefaultAttribute(100),
                new ConstantRangeAttribute(uint.MinValue, 1000u),
                new ConstantUnitAttribute("DeviceModelResources", "microSecond_µs", "5c858197-8c7f-2b3a-1d70-1d5af6e5f638", "µs", "UNIT"),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new DependencyAttribute(typeof(CDIIP_PTPSyncValue_1_GlobalDep), "STD_LockingState_1"),
                new ConstantLabelAttribute("DeviceModelResources", "PTPSyncValue", "cce6ddde-fa08-9f3b-4b3b-4d46473a478b", "PTP Sync Value", "no description available"),
                new UserLevelAttribute(4),
            };
        }
        /// <summary>
        /// Full-range unsigned 32-bit object with a locking-state dependency and dataset affinity
        /// but no ConstantLabelAttribute. CDIIP_DomainNameLength_1_Attrs is the only other factory
        /// without a label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_DeviceIPAddressU32_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(274),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute(uint.MinValue, uint.MaxValue),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new DependencyAttribute(typeof(CDIIP_DeviceIPAddressU32_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new UserLevelAttribute(4),
            };
        }
        /// <summary>
        /// Carries U32MinMaxRule with no ConstantRangeAttribute, default or dependency. Its label
        /// key "ActualStandardGateway" and text "Act. St. Gateway" also appear in
        /// CDIIP_DeviceStandardGatewayU32_1_Attrs; the two labels differ only in the third
        /// argument.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_ActualStandardGateway_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(278),
                new ConstantHelpLinkAttribute(""),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new ConstantLabelAttribute("DeviceModelResources", "ActualStandardGateway", "3245ef5c-445d-150e-39da-88cbb9ccf3f6", "Act. St. Gateway", "no description available"),
                new UserLevelValidityAttribute(4),
            };
        }
        /// <summary>
        /// Six-byte string object: the default is new byte[6] and EDDStringSizeAttribute(6) sets
        /// the same size. NoConstraintsAttribute stands where the other factories put a
        /// ConstraintAttribute, so no rule type is named. It depends on STD_LockingState_1 and has
        /// no dataset affinity.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_MACAddress_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(292),
                new ConstantHelpLinkAttribute(""),
                new ConstantStringDefaultAttribute(new byte[6]),
                new EDDStringSizeAttribute(6),
                new NoConstraintsAttribute(),
                new DependencyAttribute(typeof(CDIIP_MACAddress_1_GlobalDep), "STD_LockingState_1"),
                new ConstantLabelAttribute("DeviceModelResources", "MACAddress", "aeec0a8c-a099-2407-4b57-2f39313b4b72", "MAC address", "no description available"),
                new UserLevelAttribute(4),
            };
        }
        /// <summary>
        /// Same shape as CDIIP_DeviceIPAddressU32_1_Attrs: full uint range with U32MinMaxRule,
        /// locking-state dependency, dataset affinity and user level 4. Unlike that factory, this
        /// one adds a label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_DeviceSubnetMaskU32_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(285),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute(uint.MinValue, uint.MaxValue),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new DependencyAttribute(typeof(CDIIP_DeviceSubnetMaskU32_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "SubnetMask", "79d9ca12-f103-8fbe-86cc-d4cc3c2e4c87", "Subnet mask", "no description available"),
                new UserLevelAttribute(4),
            };
        }
        private static DataObjectDecoratorAttributeBase[] CDIIP_DeviceIPAddress_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(266),
                new ConstantHelpLinkAttribute("CDIIP_DeviceIPAddress_1_1.html"),
                new ConstantStringDefaultAttribute("192.168.1.212"),
                new ConstantStringValidationRegexAttribute("^.{0,15}$"),
                new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
                new EDDStringSizeAttribute(15),
                new DependencyAttribute(typeof(CDIIP_DeviceIPAddress_1_GlobalDep), "CDIIP_DHCPClientOnOff_1", "STD_LockingState_1"),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "IPAddress", "89ded1e9-d3fd-9c48-517d-6155185a6378", "IP address", "no description available"),
                new UserLevelAttribute(1, 3),
            };
        }
        /// <summary>
        /// Full-range unsigned 32-bit object with a locking-state dependency, dataset affinity and
        /// UserLevelAttribute(4). It reuses the "ActualStandardGateway" label of
        /// CDIIP_ActualStandardGateway_1_Attrs, which has neither a dependency nor dataset
        /// affinity.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_DeviceStandardGatewayU32_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(286),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute(uint.MinValue, uint.MaxValue),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new DependencyAttribute(typeof(CDIIP_DeviceStandardGatewayU32_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new ConstantLabelAttribute("DeviceModelResources", "ActualStandardGateway", "30340c40-520d-e9ec-275a-0c32c7b306ea", "Act. St. Gateway", "no description available"),
                new UserLevelAttribute(4),
            };
        }
        /// <summary>
        /// Unsigned 16-bit counterpart of the full-range objects: ushort.MinValue to
        /// ushort.MaxValue (0 to 65535) checked by U16MinMaxRule, so every 16-bit value passes.
        /// User level is (1, 2), as for the secondary name server, and there is no label.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_DomainNameLength_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new CommunicationConfigHARTAttribute(289),
                new ConstantHelpLinkAttribute(""),
                new ConstantRangeAttribute(ushort.MinValue, ushort.MaxValue),
                new ConstraintAttribute(typeof(U16MinMaxRule)),
                new DependencyAttribute(typeof(CDIIP_DomainNameLength_1_GlobalDep), "STD_LockingState_1"),
                new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
                new UserLevelAttribute(1, 2),
            };
        }
        /// <summary>
        /// Built like CDIIP_PTPSyncState_1_Attrs, with default 1, the LocalUserLevel dependency and
        /// UserLevelValidityAttribute(4). Its allowed values come from PreciseTimePortState_ENUM8
        /// instead.
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_PTPPortState_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(281),
                new ConstantHelpLinkAttribute(""),
                new ConstantU8DefaultAttribute(1),
                new DynamicEDDEnumeratedListAttribute(typeof(PreciseTimePortState_ENUM8)),
                new ConstraintAttribute(typeof(EDDEnumValidationRule)),
                new DependencyAttribute(typeof(CDIIP_PTPPortState_1_GlobalDep), "LocalUserLevel"),
                new ConstantLabelAttribute("DeviceModelResources", "PTPPortState", "c6fbebee-03fb-9e3b-4b3b-4d46473a447e", "PTP Port State", "no description available"),
                new UserLevelValidityAttribute(4),
            };
        }
        /// <summary>
        /// Matches CDIIP_ActualStandardGateway_1_Attrs: only U32MinMaxRule, with no range, default
        /// or dependency. It is marked DeviceReadableWritableAttribute(true, false) and given
        /// UserLevelValidityAttribute(4).
        /// </summary>
        private static DataObjectDecoratorAttributeBase[] CDIIP_PTPOffset_1_Attrs()
        {
            return new DataObjectDecoratorAttributeBase[]
            {
                new DeviceReadableWritableAttribute(true, false),
                new NotPrintableAttribute(),
                new CommunicationConfigHARTAttribute(283),
                new ConstantHelpLinkAttribute(""),
                new ConstraintAttribute(typeof(U32MinMaxRule)),
                new ConstantLabelAttribute("DeviceModelResources", "PTPOffset", "bf7b978c-a185-f535-3c5e-3e4559506773", "PTP Offset", "no description available"),
                new UserLevelValidityAttribute(4),
            };
        }
    }
    #endregion "Container"
}

#pragma warning restore 1591
