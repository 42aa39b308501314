/*
 * Declares a float data object for the reference list "Testpoint[...]" inside a nested container,
 * and gives it nine decorator attributes. A private static factory builds the attribute array. The
 * field hands the factory method itself, not its result, to AttributesProvider, so the attributes
 * are only created when the provider calls it.
 */
using CoDIA.Extension.Frameworks.DataObjects.Framework;
using CoDIA.Extension.Frameworks.DataObjects.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.ProtocolSpecific.HART.Attributes;
using CoDIA.Extension.Frameworks.DataObjects.RulesAndDependencies;
using CoDIA.Extension.Frameworks.DataObjects.Rules;
using CoDIA.Extension.Frameworks.EDDDataObjects.DataObjects;
using CoDIA.Extension.Frameworks.EDDDataObjects.Attributes;
using CoDIA.Extension.Frameworks.EDDDataObjects;
using CoDIA.Extension.Frameworks.DataObjects.Framework.DataChannelAttributes;

namespace ZenbeFen.Components.CoDIA.DeviceModel.HA_11_3A_0201_5x1B
{
	/// <summary>
	/// Container built from dataset "Parameter".
	/// </summary>
	public partial class DatasetParameterContainer : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
	{
		#region Reference list block "Testpoint[...]"

		/// <summary>
		/// Inner container class to create "Testpoint[...]".
		/// </summary>
		[global::System.CodeDom.Compiler.GeneratedCodeAttribute("CoDIA", "3.7.0.109")]
		public class MID_Testpoint_1_Array : global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectContainerBase
		{
			/// <summary>
			/// Static method to create attribute list for objects: MID_Testpoint_1
			/// </summary>
			private static DataObjectDecoratorAttributeBase[] MID_Testpoint_1_Attrs()
			{
				// The array length of 9 must match the highest index assigned below plus one.
				// Adding an attribute without enlarging the array throws IndexOutOfRangeException.
				DataObjectDecoratorAttributeBase[] attrList = new DataObjectDecoratorAttributeBase[9];
				attrList[0] = new DeviceReadableWritableAttribute(true, false);
				attrList[1] = new NotPrintableAttribute();
				attrList[2] = new CommunicationConfigHARTAttribute((short)0x2c2, global::CoDIA.Extension.Frameworks.DataObjects.Framework.Placeholder._1DependencyItem1);
				attrList[3] = new ConstantHelpLinkAttribute("");
				attrList[4] = new ConstantFloatDefaultAttribute(1F);
				attrList[5] = new ConstantEDDEditDisplayFormatAttribute("6.0f");
				attrList[6] = new ConstraintAttribute(typeof(FloatMinMaxRule),1e-05F);
				// The label text "Testpoint {0}" holds a composite-format placeholder, so a value
				// has to be supplied wherever the label is formatted.
				attrList[7] = new DynamicLabelAttribute("DeviceModelResources", "UniversalFillerWithDimension_Testpoint_Array", "88d76440-3650-022e-2844-2f504e1b6650", "Testpoint {0}", "variableTestpoint selected by TestpointSelector object.", global::CoDIA.Extension.Frameworks.DataObjects.Framework.Placeholder._7DependencyItem1);
				// Reads a static member of the enclosing DatasetParameterContainer, which the
				// nested class can reach because it is declared inside that type.
				attrList[8] = new UserLevelValidityAttribute(4, DatasetParameterContainer._String_Parameters_LocalUserLevel);
				// A new array and new attribute instances are built on every call, so callers
				// never share one list.
				return attrList;
			}
			/// <summary>
			/// MID_Testpoint_1: HART_communications
			/// </summary>
			public EDDFloatDataObject MID_Testpoint_1 = new EDDFloatDataObject(new global::CoDIA.Extension.Frameworks.DataObjects.Framework.DataObjectBase.AttributesProvider(MID_Testpoint_1_Attrs));
		}
		#endregion
	}
}
