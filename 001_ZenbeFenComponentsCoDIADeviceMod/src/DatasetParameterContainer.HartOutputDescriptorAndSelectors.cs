/*
 * Builds, for each of thirteen device parameters, the array of decorator attributes that describes
 * it. Each array holds a HART communication number, a help link, a default or range, a value list
 * or validation rule, a dependency, a label and a user level. Each private static method builds a
 * new array on every call and fills every slot it allocates. Every method except the two revision
 * ones names STD_LockingState_1 in a DependencyAttribute, so those parameters react to the lock
 * state. The PV and QV selectors are tied to their assign fields through
 * RefreshParametersAttribute field-name strings, and these strings must match the field names
 * exactly.
 */
using System;

using DoRetrievalRequestCompleteEvent = CoDIA.Extension.Frameworks.EDDDataObjects.Framework.DoRetrievalRequestCompleteEvent;
using DoRetrievalRequestCompleteEventArgs = CoDIA.Extension.Frameworks.EDDDataObjects.Framework.DoRetrievalRequestCompleteEventArgs;
using EDDFixedObjectFileClassCacheLoadCompleteEventHandler = CoDIA.Extension.Frameworks.EDDDataObjects.Framework.EDDFixedObjectFileClassCacheLoadCompleteEventHandler;

using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.EventManagement;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Presets;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Constraints;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Framework;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.Framework.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;
using CoDIA.Extension.EDDDataTypes;
using CoDIA.Extension.EDDDataTypes.DataTypes.Attributes;
using CoDIA.BasicDataTypes;
using CoDIA.BasicDataTypes.DataTypes.Framework;
using CoDIA.BasicDataTypes.DataTypes.Attributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	#region DatasetParameterContainer code

	/// <summary>
	/// Dataset Parameter container for the device.
	/// </summary>
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
        #region Member Items

        /// <summary>
        ///  Input Selection OFF status 
        /// </summary>
		public EDDU8DataObject CO_InputSelOffVisible_1;
		/// <summary>
		/// Unlike most fields here, this input selector is not described by a method in this file,
		/// but it is named in the refresh lists of both HO_PVSelector_1 and HO_PVassign_1.
		/// </summary>
		public EDDEnumerated16DataObject CO_InputSelector_1;
		/// <summary>
		/// The refresh list in HO_QVSelector_1_Attrs names this field with exactly this casing
		/// ("HO_QvAssign_1"), so a rename must update that string too.
		/// </summary>
		public EDDU8DataObject HO_QvAssign_1;
        /// <summary>
        ///  Selector for the PV 
        /// </summary>
		public EDDEnumerated16DataObject HO_PVSelector_1;
		/// <summary>
		/// Its attributes come from HO_QVSelector_1_Attrs, which gives a value list and a refresh
		/// link to HO_QvAssign_1.
		/// </summary>
		public EDDEnumerated16DataObject HO_QVSelector_1;
		/// <summary>
		/// Its attributes come from HO_PVassign_1_Attrs: a full 0..255 range and the same
		/// three-field refresh group as HO_PVSelector_1.
		/// </summary>
		public EDDU8DataObject HO_PVassign_1;
        /// <summary>
        /// STATIC - Locking state 
        /// </summary>
		public EDDBitEnumerated16DataObject STD_LockingState_1;
		
		#endregion Member Items
		
		#region Member item default value definitions
	
		#region HO_RevHART_1 HO_RevHART_1_Attrs member method

		/// <summary>
		/// Read-only revision parameter: it has a DeviceReadableWritableAttribute and a
		/// UserLevelValidityAttribute, and no dependency or dataset affinity, so it does not follow
		/// the lock state.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_RevHART_1_Attrs()
		{
			// The array length must equal the number of slots filled: a smaller size throws
			// IndexOutOfRangeException, and a larger one leaves null entries.
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[7];
			
			retVal[0] = new DeviceReadableWritableAttribute(true, false);

			retVal[1] = new CommunicationConfigHARTAttribute(365);
			retVal[2] = new ConstantHelpLinkAttribute("HO_RevHART_1_1.html");
			// The default of 7 is checked by U8MinMaxRule in slot 4; no explicit range attribute
			// is given here.
			retVal[3] = new ConstantU8DefaultAttribute(7);

			retVal[4] = new ConstraintAttribute(typeof(U8MinMaxRule));
			retVal[5] =			new ConstantLabelAttribute("DeviceModelResources", "HARTRevision", "4446836f-6e78-1e33-6789-6c8054466413", "HART revision", "Universal Command Major Revision");
			retVal[6] = new UserLevelValidityAttribute(1);
			return retVal;
		}

		#endregion HO_RevHART_1 HO_RevHART_1_Attrs member method

		#region HO_RevSW_1 HO_RevSW_1_Attrs member method

		/// <summary>
		/// Same seven-slot layout as HO_RevHART_1_Attrs, differing only in HART number, help page,
		/// default and label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_RevSW_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[7];
			
			retVal[0] = new DeviceReadableWritableAttribute(true, false);

			retVal[1] = new CommunicationConfigHARTAttribute(367);
			retVal[2] = new ConstantHelpLinkAttribute("HO_RevSW_1_1.html");
			retVal[3] = new ConstantU8DefaultAttribute(2);

			retVal[4] = new ConstraintAttribute(typeof(U8MinMaxRule));
			retVal[5] =			new ConstantLabelAttribute("DeviceModelResources", "SoftwareRevision", "b268938d-a19d-2b53-6765-68835f606c5f", "Software revision", "Software Revision");
			retVal[6] = new UserLevelValidityAttribute(1);
			return retVal;
		}

		#endregion HO_RevSW_1 HO_RevSW_1_Attrs member method

		#region HO_Descriptor_1 HO_Descriptor_1_Attrs member method

		/// <summary>
		/// The only string parameter here, and the only one with dataset affinity 1 rather than 3;
		/// it has ten slots because a regex, a size and a regex rule take the place of a numeric
		/// range.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_Descriptor_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[10];
			
			retVal[0] = new CommunicationConfigHARTAttribute(351);
			retVal[1] = new ConstantHelpLinkAttribute("HO_Descriptor_1_1.html");
			// The default is exactly 16 characters (ten visible plus six trailing spaces), so it
			// fills the full size set in slot 5 and still matches the regex in slot 3.
			retVal[2] = new ConstantStringDefaultAttribute("PROMAG 100      ");
			// After C# unescaping, the pattern allows uppercase letters, digits, space and a fixed
			// set of punctuation, up to 16 characters. For example, a lowercase "a" fails it, and
			// an empty string passes because of {0,16}.
			retVal[3] = new ConstantStringValidationRegexAttribute("^[A-Z0-9\"^ _!@\\\\#$%&'()*+,-./;:<=>?\\[\\]]{0,16}$");

			// StringRegexValidationMatchRule is the rule type attached to the pattern in slot 3;
			// removing either one breaks the link between pattern and check.
			retVal[4] = new ConstraintAttribute(typeof(StringRegexValidationMatchRule));
			// The size of 16 matches the regex upper bound; change both together or one of them
			// will reject values the other allows.
			retVal[5] = new EDDStringSizeAttribute(16);

			// The dependency receives the field name as a string, not a reference, so renaming
			// STD_LockingState_1 will not be caught at compile time.
			retVal[6] = new DependencyAttribute(typeof(HO_Descriptor_1_GlobalDep), "STD_LockingState_1");
			retVal[7] = new DatasetAffinityAttribute(1, _String_UpDownloadDatasetParameter);
			retVal[8] =			new ConstantLabelAttribute("DeviceModelResources", "HARTDescriptor", "c9f806f8-5e85-1222-5459-476f796b7f98", "HART descriptor", "A String for some device description");
			retVal[9] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_Descriptor_1 HO_Descriptor_1_Attrs member method

		#region HO_BurstCtrl_1 HO_BurstCtrl_1_Attrs member method

		/// <summary>
		/// Enumerated burst setting: the U8 default of 0 must be one of the BurstCtrlCodes_ENUM8
		/// values for EDDEnumValidationRule to accept it.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_BurstCtrl_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[9];
			
			retVal[0] = new CommunicationConfigHARTAttribute(347);
			// An empty help link here and in the other burst and assign methods means these
			// parameters get no help page name.
			retVal[1] = new ConstantHelpLinkAttribute("");
			retVal[2] = new ConstantU8DefaultAttribute(0);
			retVal[3] =			new ConstantEDDEnumeratedListAttribute(typeof(BurstCtrlCodes_ENUM8));
			retVal[4] =			new ConstraintAttribute(typeof(EDDEnumValidationRule));
			retVal[5] = new DependencyAttribute(typeof(HO_BurstCtrl_1_GlobalDep), "STD_LockingState_1");
			retVal[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);

            retVal[7] =			new ConstantLabelAttribute("DeviceModelResources", "BurstMode", "57818358-8c68-3f53-7577-60787a6fe633", "Burst mode", "Switch the Burst Mode ON/OFF");
			retVal[8] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_BurstCtrl_1 HO_BurstCtrl_1_Attrs member method

		#region HO_BurstDevVarCode1_1 HO_BurstDevVarCode1_1_Attrs member method

		/// <summary>
		/// Byte parameter with a range instead of a value list; its layout matches
		/// HO_BurstDevVarCode2_1_Attrs except for the HART number and label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_BurstDevVarCode1_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[8];
			
			retVal[0] = new CommunicationConfigHARTAttribute(348);
			retVal[1] = new ConstantHelpLinkAttribute("");
			// The casts make both bounds byte rather than int, and the range 0..255 covers every
			// byte value.
			retVal[2] =			new ConstantRangeAttribute((byte)0, (byte)255);
			retVal[3] =			new ConstraintAttribute(typeof(U8MinMaxRule));
			retVal[4] = new DependencyAttribute(typeof(HO_BurstDevVarCode1_1_GlobalDep), "STD_LockingState_1");
			retVal[5] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);

            retVal[6] = new ConstantLabelAttribute("DeviceModelResources", "BurstDeviceVariableCodeX", "3f145068-d9f8-939c-94d4-adc9baebbfda", "Burst device variable code", "Defines the DV Codes for the Burst Message, if the Cmd include DV");
			retVal[7] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_BurstDevVarCode1_1 HO_BurstDevVarCode1_1_Attrs member method

		#region HO_BurstDevVarCode2_1 HO_BurstDevVarCode2_1_Attrs member method

		/// <summary>
		/// Second burst device variable code, built exactly like the first but with its own HART
		/// number and label key.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_BurstDevVarCode2_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[8];
			
			retVal[0] = new CommunicationConfigHARTAttribute(377);
			retVal[1] = new ConstantHelpLinkAttribute("");
			retVal[2] =			new ConstantRangeAttribute((byte)0, (byte)255);
			retVal[3] =			new ConstraintAttribute(typeof(U8MinMaxRule));
			retVal[4] = new DependencyAttribute(typeof(HO_BurstDevVarCode2_1_GlobalDep), "STD_LockingState_1");
			retVal[5] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);

            retVal[6] = new ConstantLabelAttribute("DeviceModelResources", "BurstDeviceVariableCodeX_2", "3f145068-392b-939c-95d4-adc9baebbfda", "Burst device variable code 2", "Definbes the DV Codes for the Burst Message, if the Cmd include DV");
			retVal[7] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_BurstDevVarCode2_1 HO_BurstDevVarCode2_1_Attrs member method

		#region HO_EventCategoryFluidTempLow_1 HO_EventCategoryFluidTempLow_1_Attrs member method

		/// <summary>
		/// One of three event-category parameters (with DensityMonitoring and RangeCurrentOut) that
		/// share this layout: default 192, the DiagEventCategory_ENUM16 list and affinity 3. Only
		/// the HART number, help page and label differ.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_EventCategoryFluidTempLow_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[9];
			
			retVal[0] = new CommunicationConfigHARTAttribute(1005);
			retVal[1] = new ConstantHelpLinkAttribute("HO_EventCategoryFluidTempLow_1_1.html");
			retVal[2] = new ConstantU16DefaultAttribute(192);
			retVal[3] =			new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16));
			retVal[4] =			new ConstraintAttribute(typeof(EDDEnumValidationRule));
			retVal[5] = new DependencyAttribute(typeof(HO_EventCategoryFluidTempLow_1_GlobalDep), "STD_LockingState_1");
			retVal[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);

            retVal[7] =			new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_835", "3b6b4327-3718-bbb2-e5e3-bbb1eadcbedb", "Event category 835", "no description available");
			retVal[8] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_EventCategoryFluidTempLow_1 HO_EventCategoryFluidTempLow_1_Attrs member method

		#region HO_EventCategoryDensityMonitoring_1 HO_EventCategoryDensityMonitoring_1_Attrs member method

		/// <summary>
		/// Same event-category layout as HO_EventCategoryFluidTempLow_1_Attrs; only the HART
		/// number, help page and label text differ.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_EventCategoryDensityMonitoring_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[9];
			
			retVal[0] = new CommunicationConfigHARTAttribute(999);
			retVal[1] = new ConstantHelpLinkAttribute("HO_EventCategoryDensityMonitoring_1_1.html");
			retVal[2] = new ConstantU16DefaultAttribute(192);
			retVal[3] =			new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16));
			retVal[4] =			new ConstraintAttribute(typeof(EDDEnumValidationRule));
			retVal[5] = new DependencyAttribute(typeof(HO_EventCategoryDensityMonitoring_1_GlobalDep), "STD_LockingState_1");
			retVal[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);

            retVal[7] =			new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_862", "24636070-7880-eefd-0111-f819efc5cad1", "Event category 862", "no description available");
			retVal[8] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_EventCategoryDensityMonitoring_1 HO_EventCategoryDensityMonitoring_1_Attrs member method

		#region HO_PVSelector_1 HO_PVSelector_1_Attrs member method

		/// <summary>
		/// PV selector whose value list is built at run time, unlike the constant lists used
		/// elsewhere. It has no dataset affinity and no default-free range.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_PVSelector_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[9];
			
			retVal[0] = new CommunicationConfigHARTAttribute(346);
			retVal[1] = new ConstantHelpLinkAttribute("HO_PVSelector_1_1.html");
			retVal[2] = new ConstantU16DefaultAttribute(33122);
			// DynamicEDDEnumeratedListAttribute is used here instead of
			// ConstantEDDEnumeratedListAttribute, so the allowed entries of
			// CurrentInputSelector_ENUM16 are not fixed by this attribute alone.
			retVal[3] =			new DynamicEDDEnumeratedListAttribute(typeof(CurrentInputSelector_ENUM16));
			retVal[4] =			new ConstraintAttribute(typeof(EDDEnumValidationRule));
			// This is the only dependency here with two source fields: the dependency type
			// receives both CO_InputSelOffVisible_1 and the lock state.
			retVal[5] = new DependencyAttribute(typeof(HO_PVSelector_1_GlobalDep), "CO_InputSelOffVisible_1", "STD_LockingState_1");
			// HO_PVassign_1_Attrs lists the same three names, so a change to either PV parameter
			// refreshes the input selector and both PV fields.
			retVal[6] = new RefreshParametersAttribute("CO_InputSelector_1", "HO_PVassign_1", "HO_PVSelector_1");

            retVal[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignPV", "59849686-5e85-0b54-757a-5b5858580922", "Assign PV", "Vesta Code of the DV assigned to the PV");
			retVal[8] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_PVSelector_1 HO_PVSelector_1_Attrs member method

		#region HO_PVassign_1 HO_PVassign_1_Attrs member method

		/// <summary>
		/// Raw byte counterpart of the PV selector: it has a range instead of a value list and the
		/// same refresh group, so the two stay in step.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_PVassign_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[8];
			
			retVal[0] = new CommunicationConfigHARTAttribute(360);
			retVal[1] = new ConstantHelpLinkAttribute("");
			retVal[2] =			new ConstantRangeAttribute((byte)0, (byte)255);
			retVal[3] =			new ConstraintAttribute(typeof(U8MinMaxRule));
			retVal[4] = new DependencyAttribute(typeof(HO_PVassign_1_GlobalDep), "STD_LockingState_1");
			retVal[5] = new RefreshParametersAttribute("CO_InputSelector_1", "HO_PVassign_1", "HO_PVSelector_1");

            retVal[6] = new ConstantLabelAttribute("DeviceModelResources", "AssignPV", "53745586-6e99-3d4a-697f-444e16090d26", "Assign PV", "DV Code of the DV assigned to the PV");
			retVal[7] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_PVassign_1 HO_PVassign_1_Attrs member method

		#region HO_ExpandedVendorID_1 HO_ExpandedVendorID_1_Attrs member method

		/// <summary>
		/// Sixteen-bit identifier with hex formatting; it needs a higher user level (1, 4) than the
		/// other writable parameters, which use (1, 2).
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_ExpandedVendorID_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[10];
			
			retVal[0] = new CommunicationConfigHARTAttribute(1001);
			retVal[1] = new ConstantHelpLinkAttribute("HO_ExpandedVendorID_1_1.html");
			retVal[2] = new ConstantU16DefaultAttribute(17);
			// The casts select ushort bounds; 0..65535 is the full ushort range, so the range adds
			// no limit beyond the type.
			retVal[3] =			new ConstantRangeAttribute((ushort)0, (ushort)65535);
			// The edit and display formats are both "#x", so the value is entered in the same form
			// in which it is shown.
			retVal[4] = new ConstantEDDEditFormatAttribute("#x");
			retVal[5] = new ConstantEDDDisplayFormatAttribute("#x");
			retVal[6] =			new ConstraintAttribute(typeof(U16MinMaxRule));
			retVal[7] = new DependencyAttribute(typeof(HO_ExpandedVendorID_1_GlobalDep), "STD_LockingState_1");

            retVal[8] =	new ConstantLabelAttribute("DeviceModelResources", "ManufacturerID", "afccec0a-0708-a19c-8fa9-476651657699", "Manufacturer ID", "Vendor Identifier e.g. Landezo+Dradalio. Replaced the Vendor ID from HART Revision 7.");
			retVal[9] = new UserLevelAttribute(1, 4);
			return retVal;
		}

		#endregion HO_ExpandedVendorID_1 HO_ExpandedVendorID_1_Attrs member method

		#region HO_EventCategoryRangeCurrentOut_1 HO_EventCategoryRangeCurrentOut_1_Attrs member method

		/// <summary>
		/// Third event-category parameter, with the shared layout and its own HART number and
		/// label.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_EventCategoryRangeCurrentOut_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[9];
			
			retVal[0] = new CommunicationConfigHARTAttribute(998);
			retVal[1] = new ConstantHelpLinkAttribute("HO_EventCategoryRangeCurrentOut_1_1.html");
			retVal[2] = new ConstantU16DefaultAttribute(192);
			retVal[3] =			new ConstantEDDEnumeratedListAttribute(typeof(DiagEventCategory_ENUM16));
			retVal[4] =			new ConstraintAttribute(typeof(EDDEnumValidationRule));
			retVal[5] = new DependencyAttribute(typeof(HO_EventCategoryRangeCurrentOut_1_GlobalDep), "STD_LockingState_1");
			retVal[6] = new DatasetAffinityAttribute(3, _String_UpDownloadDatasetParameter);
	
			retVal[7] = new ConstantLabelAttribute("DeviceModelResources", "EventCategoryX_441", "2d564a7e-8d57-acd5-e915-deadfabfbaf9", "Event category 441", "no description available");
			retVal[8] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_EventCategoryRangeCurrentOut_1 HO_EventCategoryRangeCurrentOut_1_Attrs member method

		#region HO_QVSelector_1 HO_QVSelector_1_Attrs member method

		/// <summary>
		/// QV selector with a constant DeviceVariables_ENUM16 list. Unlike the PV selector, it
		/// refreshes only itself and HO_QvAssign_1, and it also has dataset affinity.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HO_QVSelector_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] retVal = new DataObjectDecoratorAttributeBase[10];
			
			retVal[0] = new CommunicationConfigHARTAttribute(382);
			retVal[1] = new ConstantHelpLinkAttribute("HO_QVSelector_1_1.html");
			retVal[2] = new ConstantU16DefaultAttribute(33434);
			retVal[3] =			new ConstantEDDEnumeratedListAttribute(typeof(DeviceVariables_ENUM16));
			retVal[4] =			new ConstraintAttribute(typeof(EDDEnumValidationRule));
			retVal[5] = new DependencyAttribute(typeof(HO_QVSelector_1_GlobalDep), "STD_LockingState_1");
			retVal[6] = new RefreshParametersAttribute("HO_QvAssign_1", "HO_QVSelector_1");
            // The literal 03 is plain decimal 3 in C# (there are no octal literals), the same as
            // the other affinity-3 parameters.
            retVal[7] = new DatasetAffinityAttribute(03, _String_UpDownloadDatasetParameter);
 
			retVal[8] = new ConstantLabelAttribute("DeviceModelResources", "QVAssign", "59849686-5e85-1b37-4385-67536f700922", "Assign QV", "no description available");
			retVal[9] = new UserLevelAttribute(1, 2);
			return retVal;
		}

		#endregion HO_QVSelector_1 HO_QVSelector_1_Attrs member method
		#endregion Member item default value definitions
		
	}

    #endregion DatasetParameterContainer code
}
