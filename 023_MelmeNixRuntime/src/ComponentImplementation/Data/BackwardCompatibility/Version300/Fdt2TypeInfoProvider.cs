/*
 * Stores an FDT 2 device type: its category, a TypeInfo object and an optional icon. TypeInfo is
 * written as a type name followed by a DataContractSerializer byte array inside the binary stream.
 * Deserialize must therefore read the name first to build a serializer for the same concrete type.
 * The icon is preceded by a presence flag, so a missing icon costs only one bool.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.Serialization;

using Fdt.Dtm;

using MelmeNix.Runtime.ComponentImplementation.Utilities;


namespace MelmeNix.Runtime.ComponentImplementation.Data.BackwardCompatibility.Version300
{
	internal sealed class Fdt2TypeInfoProvider : TypeInfoProvider
	{
		private Icon _deviceIcon;

		public TypeInfo TypeInfo { get; private set; }

		public Icon DeviceIcon { get { return _deviceIcon; } }


		internal override void Serialize(IFormatter formatter, Stream stream)
		{
			formatter.Serialize(stream, DtmType);

			string typeInfoAssemblyQualifiedName = FdtDatatypeHelper.GetFdtAssemblyQualifiedName(TypeInfo.GetType());
			formatter.Serialize(stream, typeInfoAssemblyQualifiedName);

			// typeInfo object serialized in its own chunk
			var ser = new DataContractSerializer(TypeInfo.GetType());

			using (var dcStream = new MemoryStream())
			{
				ser.WriteObject(dcStream, TypeInfo);
				formatter.Serialize(stream, dcStream.ToArray());
			}

			// icon stored
			bool iconPresent = _deviceIcon != null;
			formatter.Serialize(stream, iconPresent);
			if (iconPresent)
			{
				formatter.Serialize(stream, _deviceIcon);
			}
		}

		internal override void Deserialize(FDTVersion fdtVersion, IFormatter formatter, Stream stream)
		{
			DtmType = (DtmCategory)formatter.Deserialize(stream);

			var typeInfoAssemblyQualifiedName = (string)formatter.Deserialize(stream);
			Type typeInfoType = Type.GetType(typeInfoAssemblyQualifiedName);
			// Rejecting an unresolved name, or a type outside the TypeInfo hierarchy, stops the
			// contract serializer from being built for an unrelated type.
			if (typeInfoType == null || !typeof(TypeInfo).IsAssignableFrom(typeInfoType))
			{
				throw new SerializationException("Stored type is not a valid TypeInfo type.");
			}
			var data = (byte[])formatter.Deserialize(stream);

			var ser = new DataContractSerializer(typeInfoType);

			using (var dcStream = new MemoryStream(data, writable: false))
			{
				TypeInfo = (TypeInfo)ser.ReadObject(dcStream);
			}

			// The flag written by Serialize decides whether an icon value follows; without it the
			// reader could not tell.
			bool iconPresent = (bool)formatter.Deserialize(stream);
			if (iconPresent)
			{
				_deviceIcon = (Icon)formatter.Deserialize(stream);
			}

			// This record stores no version of its own, so the version passed in by
			// TypeInfoProvider.Create is kept.
			SupportedFdtVersion = fdtVersion;
		}
	}
}
