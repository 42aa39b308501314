/*
 * Builds the decorator attributes for seventeen online menus and pages of this partial HART
 * session class, with one private static builder per menu. Each call returns a new array of new
 * attribute objects, so callers never share an instance. Most builders list the same six entries
 * in the same order: the menu constraint, a style of Menu or Page, Online access, a typeof naming
 * the menu's items-list type, a label whose first argument is "DeviceModelResources", and a
 * user-level attribute whose second argument is always _String_Parameters_LocalUserLevel. Two
 * builders differ: the coating-test page adds a not-printable marker, and the module-display menu
 * uses a dynamic items list plus a dependency.
 */
using CoDIA.BasicDataTypes;
using CoDIA.Extension.DataOperation.HART;
using CoDIA.Extension.DataOperation.HARTTransConf;
using CoDIA.Extension.DataOperation.Rosemount;
using CoDIA.Extension.DataTypes;
using CoDIA.Extension.Frameworks.DataObjects.DataValueSet;
using CoDIA.Extension.Frameworks.DataObjects.Enums.HART;
using CoDIA.Extension.Frameworks.DataObjects.Enums.ProtocolSpecific.Rosemount;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.Rosemount;
using CoDIA.Extension.Frameworks.DataObjects.Sessions;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.DataStorage;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.Rosemount.HA_11_3A;
using ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B;
using ZenbeFen.Services;
using Services.Tools;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.FormatInformation;
using CoDIA.Extension.Frameworks.DataObjects.DeviceModelAbstraction;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DeviceApplicationModules.BaseModules.UserDatabase;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.Interfaces;
using CoDIA.Extension.Frameworks.DataObjects.Enums.ProtocolSpecific.Generated;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
  public partial class DatasetOnlineMenuContainer : HARTOnlineSessionBase
	{
		/// <summary>
		/// Builds the diagnostic-behavior menu: style Menu, user level 1. Its label key is
		/// "EventLevel" and its text is "Diagnostic behavior", so neither matches the
		/// EventClassConfiguration stem in the method name.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_EventClassConfiguration_1767103922_414131171_1_Attrs()
		{
			// The typeof argument ties this menu to its items-list type when the code is compiled,
			// so renaming that type without changing this reference breaks the build. The same
			// holds for every builder below.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_EventClassConfiguration_1767103922_414131171_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "EventLevel", "1b202c0d-3ad1-869e-9ab4-e6a2e6c0b71d", "Diagnostic behavior", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the heartbeat base-settings menu at user level 2. Four builders here pass 2: this
		/// one and the three labelled "VerificationPerforming".
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_HeartbeatBaseSettingsExpert_1768281044_129948740_1_Attrs()
		{
			// This builder uses style Menu. Only five other builders do: event class, sensors, the
			// first verification menu, measured values and module display. The other eleven use
			// Page.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatBaseSettingsExpert_1768281044_129948740_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "HeartbeatBaseSettings", "aebc9fed-622c-d517-eb1b-1903eefa1268", "Heartbeat base settings", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the Page-style entry for pulse/frequency/switch output 1 at user level 1. The
		/// output number appears only in the label key "PulseFrequencySwitchOutput_1" and its text,
		/// not in the PFSX method name.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_OutputConditioningSelectionPFSX_1772019769_302374515_1_Attrs()
		{
			// The label's fourth and fifth strings follow the pattern most builders use: an
			// English caption, then "no description available".
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_OutputConditioningSelectionPFSX_1772019769_302374515_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "PulseFrequencySwitchOutput_1", "9c73bbc1-dbaf-8d7f-80a0-8177805b440d", "Pulse/frequency/switch output 1", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the administration page at user level 1. This is one of the few labels whose key
		/// and English text are identical, both "Administration".
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_AdministrationPage_1804139763_121608337_1_Attrs()
		{
			// The order of entries matches the common shape described at the top. Keep the
			// constraint first if new entries are inserted, as the coating-test builder does.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_AdministrationPage_1804139763_121608337_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Administration", "27271546-cdfe-9eb8-cada-d6cc9b92a3d8", "Administration", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the sensors menu, style Menu, user level 1. The method name is plural but the
		/// label key and text are the singular "Sensor".
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_Sensors_1828870972_2144664700_1_Attrs()
		{
			// This builder shares the stem Online_Sensors_1828870972_2144664700_1 with its
			// items-list type. Only the suffix differs: _Attrs here, _MenuItemsList in the typeof.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_Sensors_1828870972_2144664700_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "Sensor", "dcb74264-6166-2538-334c-3464545277b4", "Sensor", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the first of three menus labelled with key "VerificationPerforming" and text
		/// "Performing verification ". This one is a Menu; the expert and second verification
		/// builders below are Pages. All three use user level 2.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_HeartbeatPerformVerification_1842120153_1278170632_1_Attrs()
		{
			// The three verification labels differ only in their third string. The key and English
			// text are the same in each, so that third string is the only label argument that
			// tells them apart.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatPerformVerification_1842120153_1278170632_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "VerificationPerforming", "96c1a2e4-e0ca-600c-0214-041108defa3b", "Performing verification ", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the HART input page, style Page, user level 1. The label key is "HARTInputX" and
		/// the text is "HART input".
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_HARTInputSelectionPage_1847504969_1004902476_1_Attrs()
		{
			// The label keeps the X suffix in its key, as "MeasuredValueX" does in the
			// measured-values builder.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_HARTInputSelectionPage_1847504969_1004902476_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "HARTInputX", "23280a3e-2bc5-84ac-9cb6-ad818480bee6", "HART input", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the measured-values menu, style Menu, user level 1. The key "MeasuredValueX" is
		/// singular, while the text "Measured values" is plural.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_MeasuredValues_1854475706_862378087_1_Attrs()
		{
			// Apart from its names and label strings, this array matches the sensors builder entry
			// for entry.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_MeasuredValues_1854475706_862378087_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "MeasuredValueX", "a9c8bf02-0409-d7d5-99b0-8c8ca4a09ec3", "Measured values", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the sensor-electronic-module page at user level 3. Two builders use level 3: this
		/// one and module display. The ISM in the method name does not appear in the label.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_ISMInfoPage_1858459153_978562732_1_Attrs()
		{
			// The label key is "SensorElectronicModule" and the text is "Sensor electronic
			// module". Everything else is the common Page shape.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_ISMInfoPage_1858459153_978562732_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "SensorElectronicModule", "33476171-64ae-92a1-94bc-968a7887bfdd", "Sensor electronic module", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the electrode cleaning circuit page: Page style, Online access, user level 1.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_ElectrodeCleaningCircuitry_1869087087_135147147_1_Attrs()
		{
			// The label key "ElectrodeCleaningCircuit" ends in Circuit, while the method name ends
			// in Circuitry.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_ElectrodeCleaningCircuitry_1869087087_135147147_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ElectrodeCleaningCircuit", "b5c0a5e3-9c9d-f7e1-0b12-e00804232b56", "Electrode cleaning circuit", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the second expert output-values page, style Page, user level 1. Its label key
		/// "OutputX_2" and text "Output 2" are the same as in the Output2Page builder below.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_OutputValuesExpertPage2_1898716992_1330342154_1_Attrs()
		{
			// This builder and the Output2Page builder differ in their label only by the third
			// string. A change to the shared key or caption must be made in both places to keep
			// the two in step.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_OutputValuesExpertPage2_1898716992_1330342154_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "OutputX_2", "44251228-03a8-9ba6-92bf-bcbaaecfe4c6", "Output 2", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the coating-test-points page. It is the only builder that adds
		/// NotPrintableAttribute, and the only one at user level 4, the highest level passed in
		/// this file.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_CoatingTestPointsPage_1903038356_235662438_1_Attrs()
		{
			// The not-printable marker is placed second, after the constraint. The remaining
			// entries keep the common order.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.NotPrintableAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_CoatingTestPointsPage_1903038356_235662438_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingTestPointsPage", "4b7f74b8-6caf-5a8b-a38b-8c85bb804542", "CoatingTestPointsPage", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(4, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the Output 2 page, style Page, user level 1. It shares its label key and text
		/// with the second expert output-values builder.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_Output2Page_1907335637_359665482_1_Attrs()
		{
			// Only this array's third label string and its items-list type set it apart from that
			// builder.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_Output2Page_1907335637_359665482_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "OutputX_2", "d3e8e80b-01bb-836f-324e-493f36256a4f", "Output 2", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the expert verification page, style Page, user level 2. It is the second of the
		/// three "VerificationPerforming" builders.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_HeartbeatPerformVerificationExpert_1907859252_190471456_1_Attrs()
		{
			// The label text keeps its trailing space, matching the other two verification
			// builders exactly.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatPerformVerificationExpert_1907859252_190471456_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "VerificationPerforming", "779b4f9f-b6a1-9cbe-aeac-b29afdf20734", "Performing verification ", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the display-module menu at user level 3. It is the only builder that replaces the
		/// constant items list with DynamicEDDMenuValueListAttribute and adds a
		/// DependencyAttribute.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_ModuleDisplay_1923762140_2062307054_1_Attrs()
		{
			// The dynamic list gets the items-list type plus two one-element bool arrays, both
			// false, passed as written. The dependency names a separate _GlobalDep type through
			// typeof, so that type must exist under exactly that name.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Menu),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.DynamicEDDMenuValueListAttribute(typeof(Online_ModuleDisplay_1923762140_2062307054_1_MenuItemsList), new bool[]{false,}, new bool[]{false,}),
			  new CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies.DependencyAttribute(typeof(Online_ModuleDisplay_1923762140_2062307054_1_MenuItemsList_GlobalDep), new string[]
			  {
			    "Parameters.MDI_ModuleAvailable_4"
			  }),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "ModuleDisplay", "abe5ce0c-f21f-ba9b-70b5-b39e9f82a547", "Display module ", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(3, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the first expert page for current output 1-1, style Page, user level 1. Its label
		/// is the only one whose fifth argument is not "no description available"; that string is
		/// left as written.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_Attrs()
		{
			// The label key "CurrentOutputXY_1_1" carries the 1-1 numbering, while the method name
			// uses X and ExpertPage1.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_CurrentOutput_X_ExpertPage1_1929636164_712628691_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "CurrentOutputXY_1_1", "93935d37-7050-ce04-06f3-3a24f6df3807", "Current output 1-1", "Tooling Page#76.1"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(1, _String_Parameters_LocalUserLevel)
			};
		}

		/// <summary>
		/// Builds the third "VerificationPerforming" entry, style Page, user level 2. Its name
		/// contains 1842120153, the first number in the verification menu builder's name.
		/// </summary>
		static DataObjectDecoratorAttributeBase[] Online_HeartbeatPerformVerification_1937724002_1842120153_1_Attrs()
		{
			// Its third label string shares its leading block with the verification menu's third
			// string but differs after that, so each of the three label arguments stays distinct.
			return new DataObjectDecoratorAttributeBase[]
			{ new CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects.Constraints.EDDMenuConstraintAttribute(),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuStyleAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuStyle.Page),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuAccessAttribute(CoDIA.Extension.EDDDataTypes.EnumMenuMethodAccess.Online),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.ConstantEDDMenuValueListAttribute(typeof(Online_HeartbeatPerformVerification_1937724002_1842120153_1_MenuItemsList)),
			  new CoDIA.Extension.Frameworks.DataObjects.Attributes.ConstantLabelAttribute("DeviceModelResources", "VerificationPerforming", "96c1a2e4-e0ca-6012-fe0e-040c08d9fc3c", "Performing verification ", "no description available"),
			  new CoDIA.Extension.Frameworks.EDDDataObjects.Attributes.UserLevelValidityAttribute(2, _String_Parameters_LocalUserLevel)
			};
		}
	}
}
