/*
 * Declares the data objects for one device dataset's totalizer, conductivity and related
 * diagnostic parameters, and builds the attribute array that describes each parameter: HART
 * communication setting, help link, default, display format, unit, range and validation rule,
 * label, user level, and links to other parameters. Each private static _Attrs method allocates a
 * fixed-length array, fills every slot from index 0 up, and returns it; the methods share no state
 * and need no call order. Parameters are tied together only through name strings in
 * DependencyAttribute and RefreshParametersAttribute, so the totalizer channel, unit and value
 * form one linked chain.
 */
using System.Resources;
using System.Windows.Forms;

using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies;

using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.DataObjects.Rules;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;

using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;


namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	public partial class DatasetParameterContainer : DataObjectContainerBase
	{
		#region DataObjects

		/// <summary>
		/// Public data object fields. Their names are the strings that the dependency and refresh
		/// attributes below use to find related parameters, so renaming a field without updating
		/// those string arrays breaks the link, and the compiler will not catch it.
		/// </summary>
		public EDDFloatDataObject				IC_Value_1;
		public EDDEnumerated16DataObject	IC_TotUnit_1;
		/// <summary>
		/// Second unit object for the totalizer. Its builder gives it the same default (1038) and
		/// the same dynamic Volume_ENUM16 list as IC_TotUnit_1, and IC_TotUnit_1's offline
		/// dependency names it as an input.
		/// </summary>
		public EDDEnumerated16DataObject	IC_TotUnit_1_Local;
		public EDDEnumerated16DataObject	MID_TemperatureSensorType_1;
		public EDDEnumerated16DataObject	MID_ConductivityEnable_1;
		public EDDBitEnumerated16DataObject	STD_LockingState_1;
		public EDDEnumerated16DataObject	SU_Temperature_1;
		public EDDStringASCIIDataObject		SU_UserVolumeText_1;
		public EDDFloatDataObject			SU_UserVolumeOffset_1;
		public EDDEnumerated16DataObject	SU_Conductivity_1;
		public EDDFloatDataObject			SU_UserVolumeFactor_1;

		#endregion DataObjects

		/// <summary>
		/// Pattern shared by every builder: the array length must equal the number of slots filled.
		/// Here 8 slots, 0 through 7, are all assigned. A smaller length throws
		/// IndexOutOfRangeException, and a larger one leaves null entries at the end.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] HBT_MonitoringCoilRiseTime_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[8];
																																						 
			attributes[0] = new DeviceReadableWritableAttribute(true, false);						 
			attributes[1] = new CommunicationConfigHARTAttribute(962);									 
			// Unlike the IC_ builders below, which pass an empty string, both HBT builders point
			// the help link at an HTML page named after the parameter.
			attributes[2] = new ConstantHelpLinkAttribute("HBT_MonitoringCoilRiseTime_1_1.html");		 
			attributes[3] = new ConstantEDDEditDisplayFormatAttribute("6.1f");													 
			// The unit is constant here, so it does not change with any other parameter. Contrast
			// IC_Value_1, where DynamicUnitAttribute is paired with a dependency class.
			attributes[4] = new ConstantUnitAttribute("DeviceModelResources",
							"milliSecond_ms", "88ef00ec-8f78-3038-6b81-725975777890", "ms", "UNIT");							 
			attributes[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);				 
			attributes[6] = new ConstantLabelAttribute("DeviceModelResources", "CoilCurrentShotTime",		"2624463b-4d64-9f83-befb-d0d0d3dcd8fb",		"Coil current shot time",	"no description available");
			attributes[7] = new UserLevelValidityAttribute(2);
			return attributes;
    }

		private static DataObjectDecoratorAttributeBase[] HBT_MonitoringGroundPotential_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[8];
																																						 
			attributes[0] = new DeviceReadableWritableAttribute(true, false);						 
			attributes[1] = new CommunicationConfigHARTAttribute(963);									 
			attributes[2] = new ConstantHelpLinkAttribute("HBT_MonitoringGroundPotential_1_1.html");		 
			attributes[3] = new ConstantEDDEditDisplayFormatAttribute("6.1f");													 
			attributes[4] = new ConstantUnitAttribute("DeviceModelResources",
							"Volt_V", "b8fcf1ae-f1d4-3954-665e-7c797178879a", "V", "UNIT");							 
			attributes[5] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);				 
			attributes[6] = new ConstantLabelAttribute("DeviceModelResources", "ReferenceElectrodePotentialAgainstPE",		"9986c9c3-81d5-6388-6c9e-2240623c5549",		"Reference electrode potential against PE",	"no description available");
			attributes[7] = new UserLevelValidityAttribute(2);
			return attributes;
    }

		/// <summary>
		/// Totalizer value: a float with a dynamic default and a dynamic unit. Its dependency class
		/// IC_Value_1_GlobalDep receives the three listed parameters, the user volume factor, the
		/// user volume offset and the totalizer unit, as inputs.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] IC_Value_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[10];
                                                                                         
			attributes[0] = new DeviceReadableWritableAttribute(true, false);             
			attributes[1] = new CommunicationConfigHARTAttribute(624, true );                   
			attributes[2] = new ConstantHelpLinkAttribute("");                 
			attributes[3] = new DynamicFloatDefaultAttribute(0F);          
			attributes[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");                             
			attributes[5] = new ConstraintAttribute(typeof(FloatMinMaxRule),  0.00001F );  
			attributes[6] = new DynamicUnitAttribute("DeviceModelResources",
 							"_unit", "62424b56-403d-031e-1826-fcc7020b1228", "unit", "UNIT");    
			// The string array length is written out (3) and must match the number of names given,
			// or the initializer will not compile.
			attributes[7] = new DependencyAttribute(typeof(IC_Value_1_GlobalDep),						 
				new string[3] { "SU_UserVolumeFactor_1", 
				"SU_UserVolumeOffset_1", "IC_TotUnit_1" });							 
			attributes[8] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerValueX",		"4469939b-8e92-344f-6789-556484706848",		"Totalizer value",	"no description available");
			attributes[9] = new UserLevelValidityAttribute(3);
			return attributes;
		}
		
		/// <summary>
		/// Totalizer overflow: 7 slots. It has no unit or default attribute, and its display format
		/// "6.0f" has no decimals, unlike the value's "6.4f".
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] IC_Overflow_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[7];
                                                                                         
			attributes[0] = new DeviceReadableWritableAttribute(true, false); 
			attributes[1] = new CommunicationConfigHARTAttribute(623, true );                  
			attributes[2] = new ConstantHelpLinkAttribute("");                 
			attributes[3] = new ConstantEDDEditDisplayFormatAttribute("6.0f");                             
			attributes[4] = new ConstraintAttribute(typeof(FloatMinMaxRule),  0.00001F );  
			attributes[5] = new ConstantLabelAttribute("DeviceModelResources", "TotalizerOverflowX",		"cedac1f5-f8ed-3f36-6e79-8e61874b8693",		"Totalizer overflow",	"no description available");
			attributes[6] = new UserLevelValidityAttribute(3);
			return attributes;
		}

		/// <summary>
		/// Channel selector for the totalizer, an enumerated U16 with constant default 33122,
		/// checked against InputSelectorFlow_ENUM16 by EDDEnumValidationRule.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] IC_Channel_1_Attrs()
		{ 
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[9];
                                                                                  
			attributes[0] = new NotPrintableAttribute();                        
			attributes[1] = new CommunicationConfigHARTAttribute(622);          
			attributes[2] = new ConstantHelpLinkAttribute(""); 
			attributes[3] = new ConstantU16DefaultAttribute (33122); 
			attributes[4] = new ConstantEDDEnumeratedListAttribute(typeof(
				InputSelectorFlow_ENUM16 ));               
			attributes[5] = new ConstraintAttribute( typeof( global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule ));  
			// Names IC_TotUnit_1 for refresh. IC_TotUnit_1 in turn names IC_Value_1, so a channel
			// change reaches the unit and then the value.
			attributes[6] = new RefreshParametersAttribute( new string[]{ "IC_TotUnit_1" } );  
			attributes[7] = new ConstantLabelAttribute("DeviceModelResources", "AssignProcessVariable", 
				"9aa7f5d1-02fb-a0a1-7054-786774697c9e", "Assign process variable", "no description available");
			attributes[8] = new UserLevelAttribute(5);
			return attributes;  
		}

		/// <summary>
		/// Totalizer unit: the only builder here with two DependencyAttribute entries, one global
		/// and one offline, each with its own input list. The enumerated list is dynamic
		/// (Volume_ENUM16), unlike the channel's constant list.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] IC_TotUnit_1_Attrs()
		{ 
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[11];

			attributes[0] = new NotPrintableAttribute();                        
			attributes[1] = new CommunicationConfigHARTAttribute(621);          
			attributes[2] = new ConstantHelpLinkAttribute(""); 
			attributes[3] = new ConstantU16DefaultAttribute (1038);                 
			attributes[4] = new DynamicEDDEnumeratedListAttribute(typeof(
				Volume_ENUM16 ));        
			attributes[5] = new ConstraintAttribute( typeof( global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule ));  
			// The global dependency reads only SU_UserVolumeText_1, the user volume text object
			// declared above.
			attributes[6] = new DependencyAttribute(typeof(IC_TotUnit_1_GlobalDep),    
				new string[1] { "SU_UserVolumeText_1" });    
			// This refresh passes a second argument, false, which the channel's refresh attribute
			// does not. Its meaning is set by RefreshParametersAttribute.
			attributes[7] = new RefreshParametersAttribute( new string[]{ "IC_Value_1" }, false );  
			// The offline dependency takes the local unit copy together with the value, factor and
			// offset that IC_Value_1's own dependency also reads, so both dependency classes see
			// the same inputs.
			attributes[8] = new DependencyAttribute(typeof(IC_TotUnit_1_OfflineUnitDep),
				new string[4] { "IC_TotUnit_1_Local", "IC_Value_1", "SU_UserVolumeFactor_1", 
				"SU_UserVolumeOffset_1" } ); 
			attributes[9] = new ConstantLabelAttribute("DeviceModelResources", "Unit", "4446837c-9b8f-3fd4-0215-0d0bf7040d33", 
				"Unit", "no description available");
			attributes[10] = new UserLevelAttribute(5);

			return attributes;
		}

		/// <summary>
		/// Minimal builder with 4 slots: no HART communication setting, no label and no user level.
		/// Only the default, the dynamic list and the enum validation match IC_TotUnit_1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] IC_TotUnit_1_Local_Attrs()
		{ 
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[4];

			attributes[0] = new ConstantHelpLinkAttribute(""); 
			attributes[1] = new ConstantU16DefaultAttribute (1038);                 
			attributes[2] = new DynamicEDDEnumeratedListAttribute(typeof(
				Volume_ENUM16 ));        
			attributes[3] = new ConstraintAttribute( typeof( global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule ));  

			return attributes;
		}

		/// <summary>
		/// Filter mode selector: the only builder here with a DatasetAffinityAttribute. Its
		/// dependency watches STD_LockingState_1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_SystemFilterMode_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[9];
                                                           
			attributes[0] = new CommunicationConfigHARTAttribute(713);
			attributes[1] = new ConstantHelpLinkAttribute("MID_SystemFilterMode_1_1.html");	   
			attributes[2] = new ConstantU16DefaultAttribute (941);
			attributes[3] = new ConstantEDDEnumeratedListAttribute( typeof(FilterMode_ENUM16) );   
			attributes[4] = new ConstraintAttribute( typeof( global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule ));   
			attributes[5] = new DependencyAttribute(typeof(MID_SystemFilterMode_1_GlobalDep),
																							new string[1] { "STD_LockingState_1" });
			// Uses the class member _String_UpDownloadDatasetParameter together with the value 3.
			attributes[6] = new DatasetAffinityAttribute(3,_String_UpDownloadDatasetParameter);
			attributes[7] = new ConstantLabelAttribute("DeviceModelResources", "FilterOptions", "9fe303ea-030d-85b9-b9f8-504175507298", "Filter options", "select the option for the mid specific filters");
			// This form of UserLevelAttribute takes two arguments (1, 2). MID_DebugFlags_1 and
			// MID_MediumTemperatureMax_1 use the same form with other pairs, while the others pass
			// a single level.
			attributes[8] =	new UserLevelAttribute( 1, 2 );	    
			return attributes;  
		}

		/// <summary>
		/// Conductivity Cs: a constant nF unit and no dependency, so its unit and format never
		/// change at runtime.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ConductivityCs_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[9];
                                                                                         
			attributes[0] = new DeviceReadableWritableAttribute(true, false);             
			attributes[1] = new NotPrintableAttribute();  
			attributes[2] = new CommunicationConfigHARTAttribute(872);               
			attributes[3] = new ConstantHelpLinkAttribute("");                 
			attributes[4] = new ConstantEDDEditDisplayFormatAttribute("6.4f");            
			attributes[5] = new ConstantUnitAttribute("DeviceModelResources",
							"nanoFarad_nF", "579894aa-9957-3e35-3363-7b4b070b0733", "nF", "UNIT");            
			attributes[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);             
			attributes[7] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Conductivity Cs", "2f666573-517d-f7da-ee37-9f9eeed1f3fc",		
				"Conductivity Cs", "Testpoint for conductivity analysis function");
			attributes[8] = new UserLevelValidityAttribute(4);
			return attributes;
		}

		/// <summary>
		/// Conductivity value: 12 slots, the largest array in this file. It is marked not visible
		/// and not printable, and its dynamic unit comes from MID_ConductivityValue_1_GlobalDep,
		/// which reads SU_Conductivity_1 and MID_ConductivityEnable_1.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ConductivityValue_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[12];
                                                                                         
			attributes[0] = new DeviceReadableWritableAttribute(true, false);             
			attributes[1] = new NotPrintableAttribute();    
			attributes[2] = new CommunicationConfigHARTAttribute(705);             
			attributes[3] = new NotVisibleAttribute();                 
			attributes[4] = new ConstantHelpLinkAttribute("");                 
			attributes[5] = new DynamicFloatDefaultAttribute(0F);          
			attributes[6] = new ConstantEDDEditDisplayFormatAttribute("6.4f");                             
			attributes[7] = new ConstraintAttribute(typeof(FloatMinMaxRule),  0.00001F );  
			attributes[8] = new DynamicUnitAttribute("DeviceModelResources",
											"_unit", "8798acc2-956f-5031-66ab-6f74802c2d53", "unit", "UNIT");                              
			attributes[9] = new DependencyAttribute(typeof(MID_ConductivityValue_1_GlobalDep),
																							new string[2] { "SU_Conductivity_1", "MID_ConductivityEnable_1" }); 
			attributes[10] = new ConstantLabelAttribute("DeviceModelResources", "Conductivity", "c7e210f3-1609-9ba5-c70f-466542595c91",		
				"Conductivity", "Measured conductivity");
			attributes[11] = new UserLevelValidityAttribute(4); 
			return attributes;
		}

		/// <summary>
		/// Debug flags are edited and shown in hex ("#x") and checked with U32MinMaxRule rather
		/// than the float rule.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_DebugFlags_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[10];
                                                                                         
			attributes[0] = new NotPrintableAttribute();                        
			attributes[1] = new CommunicationConfigHARTAttribute(1020);                         
			attributes[2] = new ConstantHelpLinkAttribute("");                 
			// The range spans the full unsigned 32-bit span: 0L up to 0xFFFFFFFF, which is
			// 4294967295.
			attributes[3] = new ConstantRangeAttribute(0L, 0xFFFFFFFF);    
			attributes[4] = new ConstantEDDEditFormatAttribute("#x"); 
			attributes[5] = new ConstantEDDDisplayFormatAttribute("#x"); 
			attributes[6] = new ConstraintAttribute(typeof(U32MinMaxRule));                           
			attributes[7] = new DependencyAttribute(typeof(MID_DebugFlags_1_GlobalDep),
																							new string[1] { "STD_LockingState_1" });   
			attributes[8] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_Debug flags", "fe53f707-f1c9-8d74-baeb-cdc897e4d8d2",		
				"Debug flags", "no description available");
			attributes[9] = new UserLevelAttribute( 5, 4 );
			return attributes;								
		}

		/// <summary>
		/// Short-circuit time: along with IC_TotUnit_1_Local, one of only two builders here with no
		/// label attribute.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_ShortCircuitTime_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[9];
                                                                  
			attributes[0] = new NotPrintableAttribute();                                   
			attributes[1] = new CommunicationConfigHARTAttribute(1017);                         
			attributes[2] = new ConstantHelpLinkAttribute("");                 
			// Constant float range from 0 to 255 with format "6.0f", so values are shown without
			// decimals, for example 12 rather than 12.0.
			attributes[3] = new ConstantRangeAttribute(0f, 255f);           
			attributes[4] = new ConstantEDDEditDisplayFormatAttribute("6.0f");                             
			attributes[5] = new ConstantUnitAttribute("DeviceModelResources",
											"milliSecond_ms", "6085a09f-9468-3443-6773-3765827de628", "ms", "UNIT");            
			attributes[6] = new ConstraintAttribute(typeof(FloatMinMaxRule), 0.00001F);             
			// The dependency is given with only a type and no parameter-name list, so no other
			// parameter is named as its input.
			attributes[7] = new DependencyAttribute(typeof(MID_ShortCircuitTime_1_GlobalDep));
			attributes[8] = new UserLevelAttribute(4);
			return attributes;
		}

		/// <summary>
		/// Maximum medium temperature: both the range and the unit are dynamic. The range starts at
		/// the full float span and leaves any narrowing to the dependency class.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_MediumTemperatureMax_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[11];
                                                                                           
			attributes[0] = new CommunicationConfigHARTAttribute(718);                               
			attributes[1] = new NotVisibleAttribute();                 
			attributes[2] = new ConstantHelpLinkAttribute("MID_MediumTemperatureMax_1_1.html"); 
			attributes[3] = new DynamicFloatDefaultAttribute(0F);          
			// float.MinValue to float.MaxValue places no effective bound until something changes
			// it at runtime.
			attributes[4] = new DynamicRangeAttribute(float.MinValue, float.MaxValue) ;  
			attributes[5] = new ConstantEDDEditDisplayFormatAttribute("6.1f");                             
			attributes[6] = new ConstraintAttribute(typeof(FloatMinMaxRule),  0.00001F );  
			attributes[7] = new DynamicUnitAttribute("DeviceModelResources",
											"_unit", "80a3bfcb-b299-5457-8495-3c4a7d717d98", "unit", "UNIT");            
			// The three inputs are the locking state, the temperature unit selection and the
			// temperature sensor type, so a change to any of them should reach this parameter's
			// unit or range through MID_MediumTemperatureMax_1_GlobalDep.
			attributes[8] = new DependencyAttribute(typeof(MID_MediumTemperatureMax_1_GlobalDep),
				new string[3] { "STD_LockingState_1", "SU_Temperature_1", 
				"MID_TemperatureSensorType_1"});
			attributes[9] = new ConstantLabelAttribute("DeviceModelResources", "MaximumValueX", "98c7f210-fb06-a5bc-b2f3-bcbecdcf785d",		
				"Maximum value", "All-time maximum value of measuring tube temperature.");
			attributes[10] = new UserLevelAttribute( 1, 4 );

			return attributes; 
		}

		/// <summary>
		/// Coating detection result: an enumerated value with constant default 33138, checked
		/// against YesNoNotDone_ENUM16.
		/// </summary>
		private static DataObjectDecoratorAttributeBase[] MID_CoatingDetected_1_Attrs()
		{
			DataObjectDecoratorAttributeBase[] attributes = new DataObjectDecoratorAttributeBase[9];
			
			attributes[0] = new DeviceReadableWritableAttribute(true, false);             
			attributes[1] = new NotPrintableAttribute();                        
			attributes[2] = new CommunicationConfigHARTAttribute(1023);          
			attributes[3] = new ConstantHelpLinkAttribute(""); 
			attributes[4] = new ConstantU16DefaultAttribute (33138);
			attributes[5] = new ConstantEDDEnumeratedListAttribute(typeof(        
				YesNoNotDone_ENUM16 ));    
			attributes[6] = new ConstraintAttribute( typeof( global::CoDIA.Extension.Frameworks.EDDDataObjects.RulesAndDependencies.EDDEnumValidationRule ));  

			attributes[7] = new ConstantLabelAttribute("DeviceModelResources", "UniversalFiller_CoatingDetected", "1b3a6441-6444-1210-2c4a-e8c49ce7d718",		
				"CoatingDetected", "no description available");

			attributes[8] = new UserLevelValidityAttribute(4);
			return attributes;  
		}
	}
}
