/*
 * Holds the type data of an FDT 1.2 device type. It is written and read as four values in a fixed
 * order: category, ProgID, type-info XML, supported FDT version.
 */
using System.Diagnostics.CodeAnalysis;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;

namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
	internal sealed class Fdt12XTypeInfoProvider : TypeInfoProvider
	{
		[SuppressMessage("Microsoft.Naming",
						"CA1709:IdentifiersShouldBeCasedCorrectly",
						MessageId = "ID",
						Justification = "Unfortunately, this is some published API that was originally written in .NET 1.1. It cannot be changed anymore without breaking the API.")]
		public string DtmProgId { get; private set; }

		public string XmlDeviceTypeInfo { get; private set; }


		internal override void Serialize(IFormatter formatter, Stream stream)
		{
			formatter.Serialize(stream, DtmType);
			formatter.Serialize(stream, DtmProgId);
			formatter.Serialize(stream, XmlDeviceTypeInfo);
			formatter.Serialize(stream, SupportedFdtVersion);
		}

		internal override void Deserialize(FDTVersion fdtVersion, IFormatter formatter, Stream stream)
		{
			DtmType = (Fdt.Dtm.DtmCategory)formatter.Deserialize(stream);
			DtmProgId = (string)formatter.Deserialize(stream);
			XmlDeviceTypeInfo = (string)formatter.Deserialize(stream);

			try
			{
				// If reading the stored version fails with TargetInvocationException, the FDT
				// version passed in by the caller is used instead. The record still loads, and the
				// stream position is left after the failed read.
				SupportedFdtVersion = (FDTVersion)formatter.Deserialize(stream);
			}
			catch (TargetInvocationException)
			{
				// Could be an Fdt1.3X device in an Fdt2 container.
				SupportedFdtVersion = fdtVersion;
			}
		}
	}
}
