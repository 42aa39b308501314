/*
 * Base for the device type records of each FDT version. Create picks the subclass from the FDT
 * version, checking FDT 2 before FDT 1.2, and has it read its own fields from the stream.
 */
using System;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;

namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
	internal abstract class TypeInfoProvider
	{
		public Fdt.Dtm.DtmCategory DtmType { get; protected set; }
		public FDTVersion SupportedFdtVersion { get; protected set; }


		internal abstract void Serialize(IFormatter formatter, Stream stream);

		internal abstract void Deserialize(FDTVersion fdtVersion, IFormatter formatter, Stream stream);


		internal static TypeInfoProvider Create(FDTVersion fdtVersion, IFormatter formatter, Stream stream)
		{
			if (fdtVersion.IsFdt2X)
			{
				var result = new Fdt2TypeInfoProvider();
				result.Deserialize(fdtVersion, formatter, stream);
				return result;
			}

			if (fdtVersion.IsFdt12X)
			{
				var result = new Fdt12XTypeInfoProvider();
				result.Deserialize(fdtVersion, formatter, stream);
				return result;
			}

			// A version that is neither FDT 2 nor FDT 1.2 throws NotSupportedException before
			// anything is read from the stream.
			throw new NotSupportedException(string.Format("Not supported FDT version {0}", fdtVersion));
		}
	}
}
