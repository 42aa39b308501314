/*
 * Declares five data objects for IP network and web server settings and builds the decorator
 * attribute sets for fourteen related parameters. Each private static method takes no input and
 * returns a new array. The array combines a HART communication setting, an optional default, a
 * validation constraint paired with the data it checks, a resource-backed label and a user-level
 * attribute. Many sets also add a DependencyAttribute that names its source fields through nameof.
 * Renaming any of the five fields declared here therefore updates those references at compile time
 * instead of leaving stale strings.
 */
using CoDIA.Extension.Frameworks.DataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.MethodDefinitions;
using CoDIA.Extension.Frameworks.DataObjects.MethodDefinitions.Framework;
using CoDIA.Extension.Frameworks.DataObjects.MethodDefinitions.Lifecycles;
using CoDIA.Extension.Frameworks.DataObjects.MethodDefinitions.MethodConstraints;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Infrastructure;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		/// <summary>
		/// Signed 32-bit data object. Only CDIIP_IPMode_1's dependency names it, which makes IPMode
		/// the one dependent parameter here whose sources do not include STD_LockingState_1.
		/// </summary>
		public EDDI32DataObject LocalUserLevel;
		/// <summary>
		/// Its 8-bit width matches its own attribute set, which uses a U8 default and the
		/// OffOn_ENUM8 list. The subnet mask and default gateway sets both list it as a dependency
		/// source, so changing its type affects those two parameters as well.
		/// </summary>
		public EDDEnumerated8DataObject CDIIP_DHCPClientOnOff_1;
		/// <summary>
		/// Unsigned 8-bit, matching the U8MinMaxRule in its attribute set. It is one of the three
		/// dependency sources of CDIIP_WebserverLanguage_1.
		/// </summary>
		public EDDU8DataObject CDIIP_WebserverAccess_1;
		/// <summary>
		/// 16-bit bit-enumeration named by the dependency attribute of nine of the fourteen sets
		/// below. Every set that has a DependencyAttribute lists it, except CDIIP_IPMode_1.
		/// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;
		/// <summary>
		/// 32-bit bit-enumeration listed only by the CDIIP_WebserverLanguage_1 dependency, as the
		/// first of its three sources.
		/// </summary>
		public EDDBitEnumerated32DataObject STD_LanguagesSupported_1;
		
				    /// <summary>
				    /// One of five sets that pair DeviceReadableWritableAttribute(true, false) with
				    /// UserLevelValidityAttribute instead of UserLevelAttribute, and carry no
				    /// DatasetAffinityAttribute. Like three of the others, it also has no
				    /// DependencyAttribute.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_AutoIPActiv_1_Attrs()
				    {
				        // A fresh array is allocated on every call, so a caller that changes its
				        // copy does not change what any later call returns.
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* DeviceReadableWritableAttribute */ new DeviceReadableWritableAttribute(true, false),
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(279),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantU8DefaultAttribute */ new ConstantU8DefaultAttribute(22),
				            /* ConstantEDDEnumeratedListAttribute */ new ConstantEDDEnumeratedListAttribute(typeof(AutoIPActiv_ENUM8)),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "AutoIPActiv", "6fc8d9f3-188f-3b35-1d69-2f6b587a617e", "Auto IP Active", "no description available"),
				            /* UserLevelValidityAttribute */ new UserLevelValidityAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// The regex length cap and EDDStringSizeAttribute both use 48, so they must
				    /// change together. A 48-character name passes, while a 49-character one fails
				    /// the regex. The one-character default stays well inside the limit. The regex
				    /// dot excludes line breaks, so a multi-line value is rejected at any length.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_DomainName_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(290),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantStringDefaultAttribute */ new ConstantStringDefaultAttribute("0"),
				            /* ConstantStringValidationRegexAttribute */ new ConstantStringValidationRegexAttribute("^.{0,48}$"),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				            /* EDDStringSizeAttribute */ new EDDStringSizeAttribute(48),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_DomainName_1_GlobalDep), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
				            /* UserLevelAttribute */ new UserLevelAttribute(1, 2),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// The U8 default 0 and the OffOn_ENUM8 list give the 8-bit shape that the
				    /// CDIIP_DHCPClientOnOff_1 field above declares. This set has the same layout
				    /// as the CDIIP_AutoIPOnOff_1 set, apart from the HART value, the dependency
				    /// type and the label.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_DHCPClientOnOff_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(273),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantU8DefaultAttribute */ new ConstantU8DefaultAttribute(0),
				            /* ConstantEDDEnumeratedListAttribute */ new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM8)),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_DHCPClientOnOff_1_GlobalDep), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "DHCPClient", "6bd1d0f8-0500-82b8-3b70-5455183d2b57", "DHCP client", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Numeric rather than string parameter. The ConstantRangeAttribute bounds are
				    /// 0u and 4294967295u, which is uint.MaxValue, so the pair spans every UInt32
				    /// value and U32MinMaxRule has no narrower limit to apply. Restricting the
				    /// value means changing only those two bounds.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_FirstNameServer_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(287),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantRangeAttribute */ new ConstantRangeAttribute(0u, 4294967295u),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(U32MinMaxRule)),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_FirstNameServer_1_GlobalDep), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_PrimaryNameServer", "2c474c79-7f29-f7fb-312f-322d03232e13", "PrimaryNameServer", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(1, 2),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Same 15-character regex and size pair as the subnet mask and gateway sets.
				    /// The default is 13 characters, so it passes, while a 16-character entry
				    /// fails. Unlike those two sets, this one has no DatasetAffinityAttribute, and
				    /// its dependency lists only STD_LockingState_1.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_CalibrationIPAddress_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(272),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantStringDefaultAttribute */ new ConstantStringDefaultAttribute("192.168.1.212"),
				            /* ConstantStringValidationRegexAttribute */ new ConstantStringValidationRegexAttribute("^.{0,15}$"),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				            /* EDDStringSizeAttribute */ new EDDStringSizeAttribute(15),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_CalibrationIPAddress_1_GlobalDep), nameof(STD_LockingState_1)),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "CalibrationIPAddress", "e71d4951-5d75-1081-aeac-c6c3c7cacceb", "Calibration IP Address", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// This is the only 16-bit enumeration here, so its default uses
				    /// ConstantU16DefaultAttribute, matching LanguageSelector_ENUM16. The 8-bit
				    /// enumerations use U8 defaults with ENUM8 types, and swapping one width
				    /// without the other breaks that pairing. It is one of two sets that use the
				    /// dynamic list attribute instead of the constant one. It has the most
				    /// dependency sources, three, and is the only set with ConstantHelpAttribute or
				    /// NotVisibleAttribute.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_WebserverLanguage_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(294),
				            /* NotVisibleAttribute */ new NotVisibleAttribute(),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute("CDIIP_WebserverLanguage_1_1.html"),
				            /* ConstantU16DefaultAttribute */ new ConstantU16DefaultAttribute(32888),
				            /* DynamicEDDEnumeratedListAttribute */ new DynamicEDDEnumeratedListAttribute(typeof(LanguageSelector_ENUM16)),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_WebserverLanguage_1_GlobalDep), nameof(STD_LanguagesSupported_1), nameof(STD_LockingState_1), nameof(CDIIP_WebserverAccess_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "WebserverLanguage", "07ecfc00-05e4-9ca9-c5cb-b0cbc6cf98f8", "Web server language", "no description available"),
				            /* ConstantHelpAttribute */ new ConstantHelpAttribute("DeviceModelResources", "Language_WebServer_TT", "275d4f6e-cdd2-99a1-b8d7-c6a6cc9becd5", "Set web server language", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(1),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Has the same attribute layout as the CDIIP_ActualIPAddress_1 set. Unlike
				    /// CDIIP_FirstNameServer_1, neither set supplies a ConstantRangeAttribute for
				    /// its U32MinMaxRule. The verbatim @ prefix on the label text has no effect,
				    /// because that text contains no backslashes.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_ActualSubnetMask_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* DeviceReadableWritableAttribute */ new DeviceReadableWritableAttribute(true, false),
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(276),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(U32MinMaxRule)),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "ActualSubnetMask", "a9f5ecfd-fbe7-9fac-a7d0-d5aea49de275", @"Act. SubnetMask", "no description available"),
				            /* UserLevelValidityAttribute */ new UserLevelValidityAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Depends on both the DHCP switch and the locking state, in that order. It
				    /// shares UserLevelAttribute(1, 3) only with the gateway set. The 13-character
				    /// default fits the 15-character limit that the regex and
				    /// EDDStringSizeAttribute both enforce.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_DeviceSubnetMask_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(270),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute("CDIIP_DeviceSubnetMask_1_1.html"),
				            /* ConstantStringDefaultAttribute */ new ConstantStringDefaultAttribute("255.255.255.0"),
				            /* ConstantStringValidationRegexAttribute */ new ConstantStringValidationRegexAttribute("^.{0,15}$"),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				            /* EDDStringSizeAttribute */ new EDDStringSizeAttribute(15),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_DeviceSubnetMask_1_GlobalDep), nameof(CDIIP_DHCPClientOnOff_1), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "SubnetMask", "bddce502-04e1-8bbd-a46b-6161462c797b", "Subnet mask", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(1, 3),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Although other parameters depend on this one, its own set has no
				    /// DependencyAttribute and no DatasetAffinityAttribute. Its U8MinMaxRule
				    /// matches the field's 8-bit type, but no range attribute accompanies it here.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_WebserverAccess_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* DeviceReadableWritableAttribute */ new DeviceReadableWritableAttribute(true, false),
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(301),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(U8MinMaxRule)),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_WebserverAccess", "16716571-892e-07c0-1e4d-332e11b9b206", "WebserverAccess", "no description available"),
				            /* UserLevelValidityAttribute */ new UserLevelValidityAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Mirrors the subnet mask set attribute for attribute, except for the HART
				    /// value, help link, default, dependency type and label. The seven-character
				    /// default passes the 15-character regex.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_DeviceStandardGateway_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(271),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute("CDIIP_DeviceStandardGateway_1_1.html"),
				            /* ConstantStringDefaultAttribute */ new ConstantStringDefaultAttribute("0.0.0.0"),
				            /* ConstantStringValidationRegexAttribute */ new ConstantStringValidationRegexAttribute("^.{0,15}$"),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(StringRegexValidationMatchRule)),
				            /* EDDStringSizeAttribute */ new EDDStringSizeAttribute(15),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_DeviceStandardGateway_1_GlobalDep), nameof(CDIIP_DHCPClientOnOff_1), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "DefaultGateway", "2353a8fa-d2f9-8f98-d3da-a99ebcd4f601", "Default gateway", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(1, 3),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// The U8 default is 1, whereas the other two OffOn_ENUM8 parameters, the DHCP
				    /// and auto IP switches, default to 0. Shares dataset affinity 3 with
				    /// CDIIP_WebserverLanguage_1, and its dependency lists only STD_LockingState_1.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_WebserverOnOff_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(295),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute("CDIIP_WebserverOnOff_1_1.html"),
				            /* ConstantU8DefaultAttribute */ new ConstantU8DefaultAttribute(1),
				            /* ConstantEDDEnumeratedListAttribute */ new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM8)),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_WebserverOnOff_1_GlobalDep), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "WebserverOnOff", "bdec0d03-05e7-8293-a1d6-b32759526b94", "Web server functionality", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(1, 2),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Same five-attribute shape as the actual subnet mask set: device read/write
				    /// flags, not printable, HART value, empty help link, U32MinMaxRule, label and
				    /// validity level. Only the HART value and label differ.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_ActualIPAddress_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* DeviceReadableWritableAttribute */ new DeviceReadableWritableAttribute(true, false),
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(275),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(U32MinMaxRule)),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "ActualIPAddress", "baf6cee3-b7da-6aac-b5ef-c6c888585997", "Actual IP Address", "no description available"),
				            /* UserLevelValidityAttribute */ new UserLevelValidityAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// Attribute for attribute, this matches the DHCP client set, including the 0
				    /// default, OffOn_ENUM8, user level 4 and dataset affinity 1. Keep the two in
				    /// step when one is edited.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_AutoIPOnOff_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(280),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantU8DefaultAttribute */ new ConstantU8DefaultAttribute(0),
				            /* ConstantEDDEnumeratedListAttribute */ new ConstantEDDEnumeratedListAttribute(typeof(OffOn_ENUM8)),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_AutoIPOnOff_1_GlobalDep), nameof(STD_LockingState_1)),
				            /* DatasetAffinityAttribute */ new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "AutoIPOnOff", "7dd3c2fb-e28c-2b35-1d69-2f6b587a617e", "Auto IP On/Off", "no description available"),
				            /* UserLevelAttribute */ new UserLevelAttribute(4),
				        };
				        return attrs;
				    }
				
				    /// <summary>
				    /// The only set that combines DeviceReadableWritableAttribute(true, false) and
				    /// UserLevelValidityAttribute with a DependencyAttribute. That dependency lists
				    /// LocalUserLevel alone. Like the web server language set, it takes its list
				    /// from DynamicEDDEnumeratedListAttribute, with a U8 default of 0 matching the
				    /// 8-bit IPMode_ENUM8.
				    /// </summary>
				    private static DataObjectDecoratorAttributeBase[] CDIIP_IPMode_1_Attrs()
				    {
				        var attrs = new DataObjectDecoratorAttributeBase[]
				        {
				            /* DeviceReadableWritableAttribute */ new DeviceReadableWritableAttribute(true, false),
				            /* NotPrintableAttribute */ new NotPrintableAttribute(),
				            /* CommunicationConfigHARTAttribute */ new CommunicationConfigHARTAttribute(277),
				            /* ConstantHelpLinkAttribute */ new ConstantHelpLinkAttribute(""),
				            /* ConstantU8DefaultAttribute */ new ConstantU8DefaultAttribute(0),
				            /* DynamicEDDEnumeratedListAttribute */ new DynamicEDDEnumeratedListAttribute(typeof(IPMode_ENUM8)),
				            /* ConstraintAttribute */ new ConstraintAttribute(typeof(EDDEnumValidationRule)),
				            /* DependencyAttribute */ new DependencyAttribute(typeof(CDIIP_IPMode_1_GlobalDep), nameof(LocalUserLevel)),
				            /* ConstantLabelAttribute */ new ConstantLabelAttribute("DeviceModelResources", "IPMode", "497a8358-8c6f-1523-5b6e-53f5ebe5f02e", "IP Mode", "no description available"),
				            /* UserLevelValidityAttribute */ new UserLevelValidityAttribute(4),
				        };
				        // Returned unchanged. The order of the elements is the order of the array
				        // initializer above.
				        return attrs;
				    }
				
	}
}
